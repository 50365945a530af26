' Reads invoice and payment records from SQL Server by building query text and maps the rows into
' Facturak entity objects. Every literal placed in a query goes through SqlEscape, and the one
' database name goes through SqlQuoteIdentifier. An invoice lookup reads a CFD_Encabezado header
' row, then the CFD_Detalle rows keyed by that header's Num_Encabezado, and can also read an
' IEPS/IEPS_CUERPO foreign-trade complement. A payment is read in two calls: one reads the
' CFDPGS_ENC header and another reads its CFDPGS_DET related documents. The methods that catch
' exceptions rethrow them as a plain Exception with a Spanish prefix added to the original
' message.
Option Infer Off

Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.CLASSLIBS
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Interfaces
    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe, so
        ''' O'Neil becomes O''Neil. Convert.ToString turns Nothing and DBNull into an empty string,
        ''' so such values compare against ''.
        ''' </summary>
        Private Shared Function SqlEscape(ByVal Value As Object) As String
            Return Convert.ToString(Value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Wraps a name in square brackets and doubles any closing bracket, so a]b becomes [a]]b].
        ''' This lets a name be used as an identifier without ending the bracket early.
        ''' </summary>
        Private Shared Function SqlQuoteIdentifier(ByVal Name As String) As String
            Return "[" & Convert.ToString(Name).Replace("]", "]]") & "]"
        End Function

        ''' <summary>
        ''' Fills an invoice from its key fields. If no header matches, the argument comes back
        ''' unchanged. If a header matches, the method returns a new object built from that row, so
        ''' the caller's own instance is not modified. The new object carries the detail lines and,
        ''' when the IEPS tables hold data for it, a one-element CCE list.
        ''' </summary>
        Function GetGenericSQLOperation(ByVal SQLOperation As Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo) As Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo
            Dim dtEncabezado As DataTable
            Try
                If SQLOperation IsNot Nothing Then
                    With SQLOperation
                        Dim oStrBuilder As New System.Text.StringBuilder
                        ' The header is matched on three values: the control number, the series
                        ' text held inside the Serie object, and the invoice date.
                        oStrBuilder.AppendLine(String.Format("select * from CFD_Encabezado where {0}='{1}'", INT_FLD_INTERNO, SqlEscape(.NumeroControl)))
                        oStrBuilder.AppendLine(String.Format("and {0}='{1}'", INT_FLD_SERIE, SqlEscape(.Serie.Serie)))
                        ' The date is embedded as text at whole-second precision, so it only
                        ' matches a stored value that equals that formatted moment.
                        oStrBuilder.AppendLine(String.Format("and {0}='{1}'", INT_FLD_FECHA, Format(.FechaFactura, "yyyy-MM-dd HH:mm:ss")))
                        oStrBuilder.AppendLine(DATA_TRUE_CASE)

                        dtEncabezado = SqlHelper.ExecuteDatatable(oStrBuilder.ToString, Me.ConnectionString)

                        If dtEncabezado IsNot Nothing Then
                            If dtEncabezado.Rows.Count > 0 Then
                                ' Moneda and Paridad are set here from the header row. The detail
                                ' mapping below reads both, so the header must be populated before
                                ' any detail row.
                                Dim oSalesHeaderInfo As Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo = PopulateGenericOperationInfo(dtEncabezado.Rows(0))
                                ' This swaps the local reference to the freshly built object. From
                                ' this point every assignment goes to the new instance, and the
                                ' input stays untouched.
                                SQLOperation = oSalesHeaderInfo
                                SQLOperation.dtFacturaEncabezado = dtEncabezado.Copy
                                Dim numEncabezado As String = dtEncabezado.Rows(0)("Num_Encabezado").ToString

                                Dim oStrBuilderDetail As New System.Text.StringBuilder
                                ' Detail lines are linked to the header only through
                                ' Num_Encabezado, not through the control number, series or date.
                                oStrBuilderDetail.AppendLine(String.Format("select d.* from CFD_Detalle d where d.Num_Encabezado='{0}'", SqlEscape(dtEncabezado.Rows(0)("Num_Encabezado"))))

                                dtEncabezado = SqlHelper.ExecuteDatatable(oStrBuilderDetail.ToString, Me.ConnectionString)


                                If dtEncabezado IsNot Nothing Then
                                    If dtEncabezado.Rows.Count > 0 Then
                                        ' Copy stores a separate table, so the raw detail rows
                                        ' stay available alongside the mapped Detalle objects.
                                        SQLOperation.dtFacturaDetalle = dtEncabezado.Copy

                                        For Each drDetalle As DataRow In dtEncabezado.Rows
                                            ' Each detail row is converted using the header's
                                            ' currency and exchange rate. An empty result set
                                            ' leaves Detalle as it came from
                                            ' PopulateGenericOperationInfo.
                                            SQLOperation.Detalle.Add(MapBuild_OperacionDetalleInfo(drDetalle, SQLOperation.Moneda, SQLOperation.Paridad))
                                        Next
                                    End If
                                End If

                                ' The foreign-trade complement is optional. When the IEPS table
                                ' does not exist, CCE is never assigned and the invoice is
                                ' returned with only header and details.
                                If LORVAVEX.EVRERA.DataAccess.SqlHelper.TableExists("IEPS", Me.ConnectionString) Then
                                    Dim oStrBuilderHelperValues As New System.Text.StringBuilder
                                    ' IEPS rows are matched by ARCHIVO against the header's
                                    ' Num_Encabezado. Only the first matching row feeds the
                                    ' complement below.
                                    oStrBuilderHelperValues.AppendLine(String.Format("select * from IEPS where ARCHIVO='{0}'", SqlEscape(numEncabezado)))

                                    dtEncabezado = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(oStrBuilderHelperValues.ToString, Me.ConnectionString)

                                    If dtEncabezado IsNot Nothing Then
                                        If dtEncabezado.Rows.Count > 0 Then
                                            Dim complementoFacturaMercancias As New List(Of CLS_Mercancia)

                                            Dim oStrBuilderInfo As New System.Text.StringBuilder
                                            ' The merchandise lines come from IEPS_CUERPO, matched
                                            ' by DIRECTORIO against the same Num_Encabezado. When
                                            ' there are none, the complement still gets built with
                                            ' an empty merchandise list.
                                            oStrBuilderInfo.AppendLine(String.Format("select * from IEPS_CUERPO where DIRECTORIO='{0}'", SqlEscape(numEncabezado)))

                                            Dim dtCorpusInfo As DataTable = SqlHelper.ExecuteDatatable(oStrBuilderInfo.ToString, Me.ConnectionString)

                                            If dtCorpusInfo IsNot Nothing Then
                                                If dtCorpusInfo.Rows.Count > 0 Then
                                                    ' Each body row gives exactly one CLS_Mercancia,
                                                    ' carrying a list that holds a single specific
                                                    ' description taken from the same row.
                                                    For Each drComplemento As DataRow In dtCorpusInfo.Rows
                                                        Dim DetallesEspecificos As New CLS_DescripcionEspecifica()
                                                        DetallesEspecificos.Marca = drComplemento("MARCA").ToString.Trim()
                                                        DetallesEspecificos.Modelo = drComplemento("MODELO").ToString.Trim()
                                                        DetallesEspecificos.SubModelo = drComplemento("SUBMODELO").ToString.Trim()
                                                        DetallesEspecificos.NumeroSerie = drComplemento("NUMDOC").ToString.Trim()

                                                        Dim Mercancia As New CLS_Mercancia()
                                                        Mercancia.NoIdentificacion = drComplemento("CVE_PRODSERV").ToString.Trim()
                                                        Mercancia.FraccionArancelaria = drComplemento("FRAC_ARAN").ToString.Trim()
                                                        ' Blank or null amounts become 0D. Any other text
                                                        ' goes through Convert.ToDecimal under the current
                                                        ' culture, and text it cannot parse throws, which
                                                        ' aborts the whole lookup through the Catch below.
                                                        Mercancia.CantidadAduana = If(drComplemento("CANT_ADU").ToString.Trim <> "", Convert.ToDecimal(drComplemento("CANT_ADU").ToString.Trim()), 0D)
                                                        Mercancia.UnidadAduana = drComplemento("UNI_ADU").ToString.Trim()
                                                        Mercancia.ValorUnitarioAduana = If(drComplemento("VAL_UNI").ToString.Trim <> "", Convert.ToDecimal(drComplemento("VAL_UNI").ToString.Trim()), 0D)
                                                        Mercancia.ValorDolares = If(drComplemento("VALDLLS").ToString.Trim <> "", Convert.ToDecimal(drComplemento("VALDLLS").ToString.Trim()), 0D)
                                                        Mercancia.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
                                                        Mercancia.DescripcionesEspecificas.Add(DetallesEspecificos)

                                                        complementoFacturaMercancias.Add(Mercancia)
                                                    Next
                                                End If
                                            End If

                                            ' The complement takes all its header-level fields
                                            ' from row 0 of the IEPS table. The Emisor,
                                            ' Propietario, Receptor and Destinatario sub-objects
                                            ' are used directly, so they must already exist on a
                                            ' new CLS_ComercioExteriorInfo.
                                            Dim oComercioExterior As New Facturak.Entity.CLS_ComercioExteriorInfo
                                            With oComercioExterior

                                                .Version = dtEncabezado.Rows(0)("VERSION_COMEX").ToString.Trim()

                                                .MotivoTraslado = dtEncabezado.Rows(0)("MOTIVO_TRAS").ToString.Trim()
                                                .TipoOperacion = dtEncabezado.Rows(0)("TIPO_OPER").ToString.Trim()
                                                .ClaveDePedimento = dtEncabezado.Rows(0)("CVE_PEDIM").ToString.Trim()
                                                ' CertificadoOrigen is assigned only when the column
                                                ' is non-blank, so a blank value leaves whatever
                                                ' default the property has. Non-integer text such as
                                                ' 1.5 makes Convert.ToInt32 throw.
                                                If dtEncabezado.Rows(0)("CERT_ORIG").ToString.Trim <> String.Empty Then .CertificadoOrigen = Convert.ToInt32(dtEncabezado.Rows(0)("CERT_ORIG").ToString.Trim())
                                                .NumCertificadoOrigen = dtEncabezado.Rows(0)("NUM_CERT_ORIG").ToString.Trim()
                                                .NumeroExportadorConfiable = dtEncabezado.Rows(0)("NUM_EXP_CONF").ToString.Trim()
                                                .Incoterm = dtEncabezado.Rows(0)("INCOTERM").ToString.Trim()
                                                ' Subdivision follows the same rule as
                                                ' CertificadoOrigen: it is skipped when blank and
                                                ' must be an integer otherwise.
                                                If dtEncabezado.Rows(0)("SUBDIVISION").ToString.Trim <> String.Empty Then .Subdivision = Convert.ToInt32(dtEncabezado.Rows(0)("SUBDIVISION").ToString.Trim())
                                                .Observaciones = dtEncabezado.Rows(0)("OBSERVACIONES").ToString.Trim()
                                                ' Blank exchange rates and totals become 0D rather
                                                ' than being left unset, unlike the two integer
                                                ' fields above.
                                                .TipoCambioUSD = If(dtEncabezado.Rows(0)("TIPCAMB_USD").ToString.Trim() <> String.Empty, Convert.ToDecimal(dtEncabezado.Rows(0)("TIPCAMB_USD").ToString.Trim()), 0D)
                                                .TotalUSD = If(dtEncabezado.Rows(0)("TOTAL_DOLARES").ToString.Trim() <> String.Empty, Convert.ToDecimal(dtEncabezado.Rows(0)("TOTAL_DOLARES").ToString.Trim()), 0D)

                                                .Emisor.Curp = dtEncabezado.Rows(0)("CURP_EMISOR").ToString.Trim()

                                                .Emisor.Domicilio.Calle = dtEncabezado.Rows(0)("CALLE_EMISOR").ToString.Trim()
                                                .Emisor.Domicilio.NumeroExterior = dtEncabezado.Rows(0)("NUM_EXT_EMISOR").ToString.Trim()
                                                .Emisor.Domicilio.NumeroInterior = dtEncabezado.Rows(0)("NUM_INT_EMISOR").ToString.Trim()
                                                .Emisor.Domicilio.Colonia = dtEncabezado.Rows(0)("COLONIA_EMISOR").ToString.Trim()
                                                .Emisor.Domicilio.Localidad = dtEncabezado.Rows(0)("LOCALIDAD_EMISOR").ToString.Trim()
                                                .Emisor.Domicilio.Referencia = dtEncabezado.Rows(0)("REF_EMISOR").ToString.Trim()
                                                .Emisor.Domicilio.Municipio = dtEncabezado.Rows(0)("MUNICIPIO_EMISOR").ToString.Trim()
                                                .Emisor.Domicilio.Estado = dtEncabezado.Rows(0)("ESTADO_EMISOR").ToString.Trim()
                                                .Emisor.Domicilio.Pais = dtEncabezado.Rows(0)("PAIS_EMISOR").ToString.Trim()
                                                .Emisor.Domicilio.CodigoPostal = dtEncabezado.Rows(0)("CP_EMISOR").ToString.Trim()

                                                .Propietario.NumRegIdTrib = dtEncabezado.Rows(0)("NUM_REG_IDTRIB").ToString.Trim()

                                                .Propietario.ResidenciaFiscal = dtEncabezado.Rows(0)("RESDFISC").ToString.Trim()

                                                .Receptor.Curp = dtEncabezado.Rows(0)("CURP_RECEPTOR").ToString.Trim()
                                                .Receptor.NumRegIdTrib = dtEncabezado.Rows(0)("NUM_REGIDTRIB").ToString.Trim()

                                                .Receptor.Domicilio.Calle = dtEncabezado.Rows(0)("CALLE_RECEPTOR").ToString.Trim()
                                                .Receptor.Domicilio.NumeroExterior = dtEncabezado.Rows(0)("NUM_EXT_RECEPTOR").ToString.Trim()
                                                .Receptor.Domicilio.NumeroInterior = dtEncabezado.Rows(0)("NUM_INT_RECEPTOR").ToString.Trim()
                                                .Receptor.Domicilio.Colonia = dtEncabezado.Rows(0)("COLONIA_RECEPTOR").ToString.Trim()
                                                .Receptor.Domicilio.Localidad = dtEncabezado.Rows(0)("LOCALIDAD_RECEPTOR").ToString.Trim()
                                                .Receptor.Domicilio.Referencia = dtEncabezado.Rows(0)("REF_RECEPTOR").ToString.Trim()
                                                .Receptor.Domicilio.Municipio = dtEncabezado.Rows(0)("MUNICIPIO_RECEPTOR").ToString.Trim()
                                                .Receptor.Domicilio.Estado = dtEncabezado.Rows(0)("ESTADO_RECEPTOR").ToString.Trim()
                                                .Receptor.Domicilio.Pais = dtEncabezado.Rows(0)("PAIS_RECEPTOR").ToString.Trim()
                                                .Receptor.Domicilio.CodigoPostal = dtEncabezado.Rows(0)("CP_RECEPTOR").ToString.Trim()

                                                .Destinatario.NumRegIdTrib = dtEncabezado.Rows(0)("NUM_REGIDTRIB_DEST").ToString.Trim()
                                                .Destinatario.Rfc = dtEncabezado.Rows(0)("RFC_DESTINATARIO").ToString.Trim()
                                                .Destinatario.Curp = dtEncabezado.Rows(0)("CURP_DESTINATARIO").ToString.Trim()
                                                .Destinatario.Nombre = dtEncabezado.Rows(0)("NOMBRE_DESTINATARIO").ToString.Trim()

                                                .Destinatario.Domicilio.Calle = dtEncabezado.Rows(0)("CALLE_DEST").ToString.Trim()
                                                .Destinatario.Domicilio.NumeroExterior = dtEncabezado.Rows(0)("NUM_EXT_DEST").ToString.Trim()
                                                .Destinatario.Domicilio.NumeroInterior = dtEncabezado.Rows(0)("NUM_INT_DEST").ToString.Trim()
                                                .Destinatario.Domicilio.Colonia = dtEncabezado.Rows(0)("COL_DEST").ToString.Trim()
                                                .Destinatario.Domicilio.Localidad = dtEncabezado.Rows(0)("LOC_DEST").ToString.Trim()
                                                .Destinatario.Domicilio.Referencia = dtEncabezado.Rows(0)("REF_DEST").ToString.Trim()
                                                .Destinatario.Domicilio.Municipio = dtEncabezado.Rows(0)("MPDEL_DEST").ToString.Trim()
                                                .Destinatario.Domicilio.Estado = dtEncabezado.Rows(0)("EDO_DEST").ToString.Trim()
                                                .Destinatario.Domicilio.Pais = dtEncabezado.Rows(0)("PAIS_DEST").ToString.Trim()
                                                .Destinatario.Domicilio.CodigoPostal = dtEncabezado.Rows(0)("CP_DEST").ToString.Trim()

                                                ' The list was created above and is never
                                                ' reassigned, so the first branch is the one taken.
                                                ' The list may still be empty when IEPS_CUERPO had
                                                ' no rows.
                                                .Mercancias = IIf(Not complementoFacturaMercancias Is Nothing, complementoFacturaMercancias, New List(Of CLS_Mercancia))
                                            End With
                                            Dim lstComercioExterior As New List(Of Facturak.Entity.CLS_ComercioExteriorInfo)
                                            lstComercioExterior.Add(oComercioExterior)
                                            ' Any CCE list that PopulateGenericOperationInfo may
                                            ' have set is replaced by a new list holding only this
                                            ' complement.
                                            SQLOperation.CCE = lstComercioExterior
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End With

                    ' If no header matched, this is still the caller's original object.
                    Return SQLOperation
                Else
                    ' A null argument lands in the Catch below and comes out with the same message
                    ' prefix as a database failure.
                    Throw New Exception(strErrSQLDataSourceNotValid)
                End If
            Catch ex As Exception
                Dim strMessage As String
                ' The original exception is reduced to its message text. Callers receive a new
                ' Exception without the original exception object attached.
                strMessage = String.Format("No se pudo obtener la información de facturación: {0}", ex.Message)
                Console.WriteLine(strMessage)
                Throw New Exception(strMessage)
            End Try
        End Function

        ''' <summary>
        ''' Has no declared return type, so it returns Object. It gives the NO_CUENTA of the first
        ''' matching row, or Nothing when no row matches.
        ''' </summary>
        Public Function GetCuentaMayor(CtaPartida As String, BookCuentas As String)
            Dim Cnx As String
            Cnx = Me.ConnectionString

            Dim oStrBuilder As New System.Text.StringBuilder
            ' USE switches the rest of this batch to the database named by BookCuentas, so
            ' cm_def_cuentas is read from that catalog.
            oStrBuilder.AppendLine(String.Format("use {0}", SqlQuoteIdentifier(BookCuentas)))
            ' Remove(3, 7) throws unless CtaPartida has at least ten characters. For 1234567890 it
            ' leaves 123, and substring keeps those first three characters. The result is a
            ' three-character major account used to fill #cm.
            oStrBuilder.AppendLine(String.Format("select * into #cm from cm_def_cuentas cm where cm.NO_CUENTA = substring('{0}',1,3)", SqlEscape(CtaPartida.Remove(3, 7))))
            ' The three-part name qualifies the table with the same database as the USE line, and
            ' the full CtaPartida is compared here.
            oStrBuilder.AppendLine(String.Format("select d.NO_CUENTA from {0} d where d.NO_CUENTA = '{1}'", SqlQuoteIdentifier(BookCuentas) & "..cm_def_cuentas", SqlEscape(CtaPartida)))
            oStrBuilder.AppendLine(String.Format(DATA_TRUE_CASE))


            ' The query runs on ConnectionString, unlike GetCuentaByDescripcion, which uses
            ' FacturakConnectionString.
            Dim dtCuentas As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(oStrBuilder.ToString, Cnx)
            If Not dtCuentas Is Nothing And dtCuentas.Rows.Count > 0 Then
                Return dtCuentas.Rows(0)("NO_CUENTA")
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Looks up an account by exact DESCRIPCION and returns its NO_CUENTA as Object, or Nothing
        ''' when nothing matches.
        ''' </summary>
        Public Function GetCuentaByDescripcion(Descripcion As String)
            Dim Cnx As String
            Cnx = Me.FacturakConnectionString

            Dim oStrBuilder As New System.Text.StringBuilder
            ' The whole cat_de_cuentas table is copied into #ctas, and the filter on the next line
            ' runs against that copy.
            oStrBuilder.AppendLine(String.Format("select * into #ctas from cat_de_cuentas cm"))
            oStrBuilder.AppendLine(String.Format("select * from #ctas c where c.DESCRIPCION = '{0}'", SqlEscape(Descripcion)))
            oStrBuilder.AppendLine(String.Format(DATA_TRUE_CASE))


            Dim dtCuentas As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(oStrBuilder.ToString, Cnx)
            If Not dtCuentas Is Nothing And dtCuentas.Rows.Count > 0 Then
                Return dtCuentas.Rows(0)("NO_CUENTA")
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Fills a payment header by its Id and payment date. The result is a new CLS_Pago built
        ''' from the first CFDPGS_ENC row, or the unchanged argument when no row matches. Related
        ''' documents are not loaded here; GetGenericSQLOperationPagoDetail reads those.
        ''' </summary>
        Public Function GetGenericSQLOperationPago(ByVal SQLOperation As EntityObjects.Complementos.CLS_Pago) As Facturak.EntityObjects.Complementos.CLS_Pago
            Dim dtEncabezado As DataTable
            Try
                If SQLOperation IsNot Nothing Then
                    With SQLOperation
                        Dim oStrBuilder As New System.Text.StringBuilder
                        ' CONDINT is compared with the payment Id, written as a literal column
                        ' name rather than a shared constant.
                        oStrBuilder.AppendLine(String.Format("select * from CFDPGS_ENC where {0}='{1}'", "CONDINT", SqlEscape(.Id)))
                        ' FechaPago passes through Convert.ToDateTime first, so it must be
                        ' convertible to a date. A bad value throws and is wrapped by the Catch.
                        oStrBuilder.AppendLine(String.Format("and {0}='{1}'", "FECHA_DOC", Format(Convert.ToDateTime(.FechaPago), "yyyy-MM-dd HH:mm:ss")))
                        oStrBuilder.AppendLine(DATA_TRUE_CASE)

                        dtEncabezado = SqlHelper.ExecuteDatatable(oStrBuilder.ToString, Me.ConnectionString)

                        If dtEncabezado IsNot Nothing Then
                            If dtEncabezado.Rows.Count > 0 Then
                                ' Only row 0 is mapped. Any further matching headers are ignored.
                                Dim oPago As Facturak.EntityObjects.Complementos.CLS_Pago = FillFacturasServiciosCreditoPagos(dtEncabezado.Rows(0))
                                SQLOperation = oPago
                            End If
                        End If

                    End With

                    Return SQLOperation
                Else
                    Throw New Exception(strErrSQLDataSourceNotValid)
                End If


            Catch ex As Exception
                Dim strMessage As String
                strMessage = String.Format("No se pudo obtener la información de facturación: {0}", ex.Message)
                Console.WriteLine(strMessage)
                Throw New Exception(strMessage)
            End Try
        End Function

        ''' <summary>
        ''' Returns one CLS_DoctoRelacionado for each CFDPGS_DET row whose CONDINT equals idenc, or
        ''' an empty list when there are none.
        ''' </summary>
        Public Function GetGenericSQLOperationPagoDetail(idenc As String) As List(Of CLS_DoctoRelacionado)
            Dim dtDetail As DataTable
            Dim dtDetailInfo As CLS_DoctoRelacionado
            Dim dtDetailComplemento As List(Of CLS_DoctoRelacionado)
            Try
                dtDetailComplemento = New List(Of CLS_DoctoRelacionado)

                dtDetailInfo = New CLS_DoctoRelacionado

                If Not dtDetailInfo Is Nothing Then
                    Dim oStrBuilderInfo As New System.Text.StringBuilder
                    ' The same CONDINT key links a payment header to its detail rows, so idenc is
                    ' expected to be the payment's Id.
                    oStrBuilderInfo.AppendLine(String.Format("select * from CFDPGS_DET where CONDINT='{0}'", SqlEscape(idenc)))
                    dtDetail = SqlHelper.ExecuteDatatable(oStrBuilderInfo.ToString, Me.ConnectionString)

                    If Not dtDetail Is Nothing Then
                        If dtDetail.Rows.Count > 0 Then
                            ' Each row is mapped independently. The list keeps the row order
                            ' returned by the query, which has no ORDER BY.
                            For Each drCorpus As DataRow In dtDetail.Rows
                                dtDetailInfo = MapBuild_DocumentoRelacionadoInfo(drCorpus)
                                dtDetailComplemento.Add(dtDetailInfo)
                            Next
                        End If
                    End If
                Else
                    Throw New Exception(strErrSQLDataSourceNotValid)
                End If

                Return dtDetailComplemento
            Catch ex As Exception
                Dim strMessage As String
                strMessage = String.Format("No se pudo obtener la información de facturación: {0}", ex.Message)
                Console.WriteLine(strMessage)
                Throw New Exception(strMessage)
            End Try
        End Function

        ''' <summary>
        ''' Returns the INT_FLD_INTERNO value of the CFDPGS_DET rows for a payment key. It returns
        ''' an empty string when none exist and throws the wrapped exception when Num_Control is
        ''' Nothing.
        ''' </summary>
        Public Function GetNoControlPagoDetail(Num_Control As String) As String
            Dim Num_Conbtrol_Detail As String = String.Empty
            Dim dtDetail As DataTable
            Try

                If Not Num_Control Is Nothing Then
                    dtDetail = SqlHelper.ExecuteDatatable(String.Format("select * from CFDPGS_DET where CONDINT='{0}'", SqlEscape(Num_Control)), Me.ConnectionString)

                    If Not dtDetail Is Nothing Then
                        If dtDetail.Rows.Count > 0 Then
                            ' Each row overwrites the result, so with several rows the value comes
                            ' from the last one the unordered query returns.
                            For Each drCorpus As DataRow In dtDetail.Rows
                                Num_Conbtrol_Detail = drCorpus(INT_FLD_INTERNO)
                            Next
                        End If
                    End If
                Else
                    Throw New Exception(strErrSQLDataSourceNotValid)
                End If

                Return Num_Conbtrol_Detail
            Catch ex As Exception
                Dim strMessage As String
                strMessage = String.Format("No se pudo obtener la información de facturación: {0}", ex.Message)
                Console.WriteLine(strMessage)
                Throw New Exception(strMessage)
            End Try
        End Function

        ''' <summary>
        ''' Looks up an invoice by control number, series and RFC instead of by date. It returns
        ''' Nothing when no header matches. This overload reads no IEPS complement and runs
        ''' VerifyMissingFields on the result.
        ''' </summary>
        Function GetGenericSQLOperation(NoControl As String, Serie As String, RFC As String) As Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo
            Dim dtEncabezado As DataTable
            Dim oGenericInfo As Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo = Nothing
            Try
                Dim oStrBuilder As New System.Text.StringBuilder
                ' A Nothing argument becomes an empty literal through SqlEscape, so it only
                ' matches empty column values.
                oStrBuilder.AppendLine(String.Format("select * from CFD_Encabezado where {0}='{1}'", INT_FLD_INTERNO, SqlEscape(NoControl)))
                oStrBuilder.AppendLine(String.Format("and {0}='{1}'", INT_FLD_SERIE, SqlEscape(Serie)))
                ' No DATA_TRUE_CASE line is appended here, unlike the date-based overload.
                oStrBuilder.AppendLine(String.Format("and {0}='{1}'", INT_FLD_RFC, SqlEscape(RFC)))
                dtEncabezado = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(oStrBuilder.ToString, Me.ConnectionString)

                If dtEncabezado IsNot Nothing Then
                    If dtEncabezado.Rows.Count > 0 Then
                        ' The header row is mapped first so that Moneda and Paridad are ready for
                        ' the detail mapping below.
                        Dim oSalesHeaderInfo As Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo = PopulateGenericOperationInfo(dtEncabezado.Rows(0))
                        oGenericInfo = oSalesHeaderInfo
                        oGenericInfo.dtFacturaEncabezado = dtEncabezado.Copy

                        Dim oStrBuilderDetail As New System.Text.StringBuilder
                        ' As in the other overload, the detail rows are tied to the header only
                        ' through Num_Encabezado.
                        oStrBuilderDetail.AppendLine(String.Format("select d.* from CFD_Detalle d where d.Num_Encabezado='{0}'", SqlEscape(dtEncabezado.Rows(0)("Num_Encabezado"))))

                        dtEncabezado = SqlHelper.ExecuteDatatable(oStrBuilderDetail.ToString, Me.ConnectionString)
                        If dtEncabezado IsNot Nothing Then
                            If dtEncabezado.Rows.Count > 0 Then
                                oGenericInfo.dtFacturaDetalle = dtEncabezado.Copy

                                For Each drDetalle As DataRow In dtEncabezado.Rows
                                    oGenericInfo.Detalle.Add(MapBuild_OperacionDetalleInfo(drDetalle, oGenericInfo.Moneda, oGenericInfo.Paridad))
                                Next
                            End If
                        End If

                        ' This runs after both header and details are loaded, and only when a
                        ' header row was found.
                        VerifyMissingFields(oGenericInfo)
                    End If
                End If

                Return oGenericInfo
            Catch ex As Exception
                Dim strMessage As String
                strMessage = String.Format("No se pudo obtener la información de facturación: {0}", ex.Message)
                Console.WriteLine(strMessage)
                Throw New Exception(strMessage)
            End Try
        End Function
    End Class

End Namespace
