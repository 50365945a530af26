' Reads one invoice header row from a book's header table and copies it into a new
' CLS_OperacionInfo, then attaches that operation's detail lines. CLS_MAESTRA first turns
' SerieInfo.BookId into a table name, and the row is selected by asiIDAsi equal to
' OperacionInfo.Id. The column values are copied onto the header, receiver, issuing-place and
' delivery sub-objects, with defaults or skipped assignments for nulls. SerieInfo fills the folio
' series, book and voucher type. GetOperacionDetalle is called last, with the fully populated
' header. ConnectionString and ExecuteDatatable come from CLS_BaseDataObject and must be usable
' before the call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Facturak.BusinessLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Both arguments must be non-null; only OperacionInfo.Id is read from the second one, and a
    ''' new object is built and returned rather than filling the one passed in. The result is
    ''' Nothing when the query yields no table or no rows, so callers must test for Nothing before
    ''' using it.
    ''' </summary>
    Public Function GetOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Try
            ' Stays Nothing unless a matching row is found below, which is what gives the
            ' not-found result.
            Dim _OperacionInfo As CLS_OperacionInfo = Nothing

            Dim _DT As DataTable
            Dim _Row As DataRow
            ' The header table differs per book, so its name is looked up from BookId each time.
            ' The same string is later stored in BookName, so the returned object records which
            ' table it was read from.
            Dim _bookName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(SerieInfo.BookId)
            ' The table name and Id are spliced into the SQL text as-is, so an Id of 42 yields a
            ' query ending in WHERE asiIDAsi=42. SELECT * means the columns come from the table
            ' itself, and every column read below must exist in it (asiGranTotal is the only one
            ' checked first), or the DataRow indexer throws ArgumentException.
            Dim _Query As String = String.Format("SELECT * FROM {0} WHERE asiIDAsi={1}", _bookName, OperacionInfo.Id)
            _DT = ExecuteDatatable(_Query, Nothing, Nothing)
            If _DT IsNot Nothing Then
                If _DT.Rows.Count > 0 Then
                    ' Only the first row is used; any further rows with the same asiIDAsi are
                    ' ignored.
                    _Row = _DT.Rows(0)
                    _OperacionInfo = New CLS_OperacionInfo
                    ' Id and asiFecha are converted without a DBNull test, so both columns must be
                    ' non-null or the conversion to the property types fails and the exception
                    ' leaves the method.
                    _OperacionInfo.Id = _Row("asiIDAsi")
                    _OperacionInfo.FechaFactura = _Row("asiFecha")
                    _OperacionInfo.FormaPago = IIf(Not IsDBNull(_Row("asiFormaPago").ToString()), _Row("asiFormaPago").ToString(), "")
                    _OperacionInfo.CondicionesPago = IIf(Not IsDBNull(_Row("asiCondicionPago").ToString()), _Row("asiCondicionPago").ToString(), "")
                    _OperacionInfo.MotivoDescuento = IIf(Not IsDBNull(_Row("asiMotivoDescuento").ToString()), _Row("asiMotivoDescuento").ToString(), "")
                    _OperacionInfo.MetodoPago = IIf(Not IsDBNull(_Row("asiMetodoPago").ToString()), _Row("asiMetodoPago").ToString(), "")
                    ' NumeroOrden is tested on the raw column, so a null column ends as "0"
                    ' rather than an empty string.
                    _OperacionInfo.NumeroOrden = IIf(Not IsDBNull(_Row("asiNumeroOrden")), _Row("asiNumeroOrden").ToString(), "0")
                    ' DBNull.ToString() gives an empty string, so a null asiMoneda becomes "" and
                    ' no IsDBNull test is needed here; Trim removes padding from fixed-width
                    ' columns.
                    _OperacionInfo.Moneda = _Row("asiMoneda").ToString().Trim()
                    ' IIf returns Object and evaluates both branches. Reading the column twice is
                    ' harmless, and the chosen value is converted to the property's type on
                    ' assignment, giving 0 when the column is null.
                    _OperacionInfo.Paridad = IIf(Not IsDBNull(_Row("asiParidad")), _Row("asiParidad"), 0)

                    ' ExpedidoEn is written into directly, so the CLS_OperacionInfo constructor
                    ' must already have created it. Null address parts become the literal text
                    ' "N/A", not an empty string, and non-null values are kept untrimmed.
                    _OperacionInfo.ExpedidoEn.Nombre = IIf(Not IsDBNull(_Row("asiExpedidoEn")), _Row("asiExpedidoEn").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.Calle = IIf(Not IsDBNull(_Row("asiExpedidoCalle")), _Row("asiExpedidoCalle").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.NoExterior = IIf(Not IsDBNull(_Row("asiExpedidoNumero")), _Row("asiExpedidoNumero").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.NoInterior = IIf(Not IsDBNull(_Row("asiExpedidoNumeroInt")), _Row("asiExpedidoNumeroInt").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.Referencia = IIf(Not IsDBNull(_Row("asiExpedidoReferencia")), _Row("asiExpedidoReferencia").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.Colonia = IIf(Not IsDBNull(_Row("asiExpedidoColonia")), _Row("asiExpedidoColonia").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.Localidad = IIf(Not IsDBNull(_Row("asiExpedidoLocalidad")), _Row("asiExpedidoLocalidad").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.Municipio = IIf(Not IsDBNull(_Row("asiExpedidoMunicipio")), _Row("asiExpedidoMunicipio").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.Estado = IIf(Not IsDBNull(_Row("asiExpedidoEstado")), _Row("asiExpedidoEstado").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.Pais = IIf(Not IsDBNull(_Row("asiExpedidoPais")), _Row("asiExpedidoPais").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.CodigoPostal = IIf(Not IsDBNull(_Row("asiExpedidoCodigoPostal")), _Row("asiExpedidoCodigoPostal").ToString(), "N/A")
                    _OperacionInfo.ExpedidoEn.LugarExpedicion = IIf(Not IsDBNull(_Row("asiLugarExpedicion")), _Row("asiLugarExpedicion").ToString(), "N/A")

                    ' The client key is trimmed and turns a null into "". The other receiver
                    ' fields below use "N/A" for nulls, and Receptor and its DomicilioFical must
                    ' already exist on the new object.
                    _OperacionInfo.Receptor.ClaveCliente = _Row("asiCliente").ToString().Trim()
                    _OperacionInfo.Receptor.Rfc = IIf(Not IsDBNull(_Row("asiClienteRFC")), _Row("asiClienteRFC").ToString(), "N/A")
                    _OperacionInfo.Receptor.NombreComercial = IIf(Not IsDBNull(_Row("asiClienteNombre")), _Row("asiClienteNombre").ToString(), "N/A")
                    _OperacionInfo.Receptor.RazonSocial = IIf(Not IsDBNull(_Row("asiClienteRazonSocial")), _Row("asiClienteRazonSocial").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.Calle = IIf(Not IsDBNull(_Row("asiClienteDireccion")), _Row("asiClienteDireccion").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.noExterior = IIf(Not IsDBNull(_Row("asiClienteNumero")), _Row("asiClienteNumero").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.noInterior = IIf(Not IsDBNull(_Row("asiClienteNumeroInt")), _Row("asiClienteNumeroInt").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.Referencia = IIf(Not IsDBNull(_Row("asiClienteReferencia")), _Row("asiClienteReferencia").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.Colonia = IIf(Not IsDBNull(_Row("asiClienteColonia")), _Row("asiClienteColonia").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.Localidad = IIf(Not IsDBNull(_Row("asiClienteLocalidad")), _Row("asiClienteLocalidad").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.Municipio = IIf(Not IsDBNull(_Row("asiClienteMunicipio")), _Row("asiClienteMunicipio").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.Estado = IIf(Not IsDBNull(_Row("asiClienteEstado")), _Row("asiClienteEstado").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.Pais = IIf(Not IsDBNull(_Row("asiClientePais")), _Row("asiClientePais").ToString(), "N/A")
                    _OperacionInfo.Receptor.DomicilioFical.CodigoPostal = IIf(Not IsDBNull(_Row("asiClienteCodigoPostal")), _Row("asiClienteCodigoPostal").ToString(), "N/A")
                    ' Email is the one receiver field that falls back to String.Empty instead of
                    ' "N/A".
                    _OperacionInfo.Receptor.Email = IIf(Not IsDBNull(_Row("asiClienteEmail")), _Row("asiClienteEmail").ToString(), String.Empty)

                    ' Monetary totals and rates fall back to 0 when null, so every amount property
                    ' holds a number after this block.
                    _OperacionInfo.Subtotal = IIf(Not IsDBNull(_Row("asiSubTotal")), _Row("asiSubTotal"), 0)
                    _OperacionInfo.DescuentoImporte = IIf(Not IsDBNull(_Row("asiDescuentoImporte")), _Row("asiDescuentoImporte"), 0)
                    _OperacionInfo.TasaIva = IIf(Not IsDBNull(_Row("asiIvaPorciento")), _Row("asiIvaPorciento"), 0)
                    _OperacionInfo.TotalIva = IIf(Not IsDBNull(_Row("asiIvaImporte")), _Row("asiIvaImporte"), 0)
                    _OperacionInfo.TotalImporte = IIf(Not IsDBNull(_Row("asiTotalFactura")), _Row("asiTotalFactura"), 0)
                    _OperacionInfo.IsrRetenido = IIf(Not IsDBNull(_Row("asiRetISRImporte")), _Row("asiRetISRImporte"), 0)
                    _OperacionInfo.IvaRetenido = IIf(Not IsDBNull(_Row("asiRetIvaImporte")), _Row("asiRetIvaImporte"), 0)
                    ' From here, most optional columns are assigned only when non-null, so a null
                    ' leaves whatever default CLS_OperacionInfo gives that property. The asiIEPS
                    ' columns feed the ISH properties.
                    If Not IsDBNull(_Row("asiIEPSPorciento")) Then
                        _OperacionInfo.ISHPorciento = _Row("asiIEPSPorciento")
                    End If
                    If Not IsDBNull(_Row("asiIEPSImporte")) Then
                        _OperacionInfo.ISHImporte = _Row("asiIEPSImporte")
                    End If
                    If Not IsDBNull(_Row("asiImpLocRetenidoDescripcion")) Then
                        _OperacionInfo.ImpLocRetenidoDescripcion = _Row("asiImpLocRetenidoDescripcion")
                    End If
                    If Not IsDBNull(_Row("asiImpLocRetenidoTasa")) Then
                        _OperacionInfo.ImpLocRetenidoTasa = _Row("asiImpLocRetenidoTasa")
                    End If
                    If Not IsDBNull(_Row("asiImpLocRetenidoImporte")) Then
                        _OperacionInfo.ImpLocRetenidoImporte = _Row("asiImpLocRetenidoImporte")
                    End If
                    If Not IsDBNull(_Row("asiImpLocTrasladoDescripcion")) Then
                        _OperacionInfo.ImpLocTrasladoDescripcion = _Row("asiImpLocTrasladoDescripcion")
                    End If
                    If Not IsDBNull(_Row("asiImpLocTrasladoTasa")) Then
                        _OperacionInfo.ImpLocTrasladoTasa = _Row("asiImpLocTrasladoTasa")
                    End If
                    If Not IsDBNull(_Row("asiImpLocTrasladoImporte")) Then
                        _OperacionInfo.ImpLocTrasladoImporte = _Row("asiImpLocTrasladoImporte")
                    End If

                    ' asiEstatus is taken as the generated flag, and a null counts as not
                    ' generated.
                    _OperacionInfo.IsGenerated = IIf(Not IsDBNull(_Row("asiEstatus")), _Row("asiEstatus"), False)
                    _OperacionInfo.NumeroControl = IIf(Not IsDBNull(_Row("asiNumFac")), _Row("asiNumFac").ToString(), "N/A")
                    ' asiCtaCte and the other ToString().Trim() reads below treat null and blank
                    ' alike, both ending as "".
                    _OperacionInfo.NumCtaPago = _Row("asiCtaCte").ToString().Trim()

                    ' These fields describe an earlier fiscal document. UUID and series are always
                    ' strings (possibly ""), while the date and amount are assigned only when
                    ' present.
                    _OperacionInfo.FolioFiscalOriginal = _Row("asiFacturaUUIDOriginal").ToString().Trim()
                    _OperacionInfo.SerieFolioFiscalOriginal = _Row("asiFacturaSerieOriginal").ToString().Trim()
                    If Not IsDBNull(_Row("asiFacturaFechaOriginal")) Then
                        _OperacionInfo.FechaFolioFiscalOriginal = _Row("asiFacturaFechaOriginal")
                    End If
                    If Not IsDBNull(_Row("asiFacturaMontoOriginal")) Then
                        _OperacionInfo.MontoFolioFiscalOriginal = _Row("asiFacturaMontoOriginal")
                    End If

                    ' The folio series comes from SerieInfo, not from the row, so it matches the
                    ' series the caller asked with.
                    _OperacionInfo.FolioSerie = SerieInfo.Serie
                    _OperacionInfo.FolioNumber = _Row("asiFactura").ToString().Trim()

                    ' A null or blank asiFactura trims to "", which becomes "0". For example, a
                    ' value of "   " ends as "0", so FolioNumber is never empty.
                    If (String.IsNullOrEmpty(_OperacionInfo.FolioNumber)) Then
                        _OperacionInfo.FolioNumber = "0"
                    End If

                    ' BookId and BookName are copied from the lookup inputs, tying the returned
                    ' object to the table it was read from.
                    _OperacionInfo.BookId = SerieInfo.BookId
                    _OperacionInfo.BookName = _bookName
                    ' The voucher type is resolved through a separate business-layer object, using
                    ' SerieInfo.OperationType and the same connection string, rather than from any
                    ' column of the row.
                    _OperacionInfo.TipoComprobante = New CLS_TipoComprobanteBAL With {.ConnectionString = ConnectionString} _
                                                         .GetTipoComprobante(SerieInfo.OperationType)

                    ' Accounting department, account key and the numbered observation and
                    ' extra-numeric fields are optional. Each is copied only when its column is
                    ' non-null.
                    If Not IsDBNull(_Row("asiDepartamento")) Then
                        _OperacionInfo.Departamento = _Row("asiDepartamento")
                    End If
                    If Not IsDBNull(_Row("asiCtaContable")) Then
                        _OperacionInfo.CveCtaContable = _Row("asiCtaContable")
                    End If

                    If Not IsDBNull(_Row("asiObservaciones1")) Then
                        _OperacionInfo.Observaciones1 = _Row("asiObservaciones1")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones2")) Then
                        _OperacionInfo.Observaciones2 = _Row("asiObservaciones2")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones3")) Then
                        _OperacionInfo.Observaciones3 = _Row("asiObservaciones3")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones4")) Then
                        _OperacionInfo.Observaciones4 = _Row("asiObservaciones4")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones5")) Then
                        _OperacionInfo.Observaciones5 = _Row("asiObservaciones5")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones6")) Then
                        _OperacionInfo.Observaciones6 = _Row("asiObservaciones6")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones7")) Then
                        _OperacionInfo.Observaciones7 = _Row("asiObservaciones7")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones8")) Then
                        _OperacionInfo.Observaciones8 = _Row("asiObservaciones8")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones9")) Then
                        _OperacionInfo.Observaciones9 = _Row("asiObservaciones9")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones10")) Then
                        _OperacionInfo.Observaciones10 = _Row("asiObservaciones10")
                    End If

                    If Not IsDBNull(_Row("asiExtraNumerico1")) Then
                        _OperacionInfo.ExtraNumerico1 = _Row("asiExtraNumerico1")
                    End If
                    If Not IsDBNull(_Row("asiExtraNumerico2")) Then
                        _OperacionInfo.ExtraNumerico2 = _Row("asiExtraNumerico2")
                    End If
                    If Not IsDBNull(_Row("asiExtraNumerico3")) Then
                        _OperacionInfo.ExtraNumerico3 = _Row("asiExtraNumerico3")
                    End If
                    If Not IsDBNull(_Row("asiExtraNumerico4")) Then
                        _OperacionInfo.ExtraNumerico4 = _Row("asiExtraNumerico4")
                    End If
                    If Not IsDBNull(_Row("asiExtraNumerico5")) Then
                        _OperacionInfo.ExtraNumerico5 = _Row("asiExtraNumerico5")
                    End If
                    If Not IsDBNull(_Row("asiExtraNumerico6")) Then
                        _OperacionInfo.ExtraNumerico6 = _Row("asiExtraNumerico6")
                    End If
                    If Not IsDBNull(_Row("asiExtraNumerico7")) Then
                        _OperacionInfo.ExtraNumerico7 = _Row("asiExtraNumerico7")
                    End If
                    If Not IsDBNull(_Row("asiExtraNumerico8")) Then
                        _OperacionInfo.ExtraNumerico8 = _Row("asiExtraNumerico8")
                    End If
                    If Not IsDBNull(_Row("asiExtraNumerico9")) Then
                        _OperacionInfo.ExtraNumerico9 = _Row("asiExtraNumerico9")
                    End If
                    If Not IsDBNull(_Row("asiExtraNumerico10")) Then
                        _OperacionInfo.ExtraNumerico10 = _Row("asiExtraNumerico10")
                    End If

                    ' These columns carry the related-document link and the receiver's foreign tax
                    ' data. They are set only when present, so absent values keep the property
                    ' defaults.
                    If Not IsDBNull(_Row("asiTipoRelacionCFDIRelacionado")) Then
                        _OperacionInfo.TipoRelacionCFDIRelacionado = _Row("asiTipoRelacionCFDIRelacionado")
                    End If
                    If Not IsDBNull(_Row("asiUUIDCFDIRelacionado")) Then
                        _OperacionInfo.UUIDCFDIRelacionado = _Row("asiUUIDCFDIRelacionado")
                    End If
                    If Not IsDBNull(_Row("asiResidenciaFiscal")) Then
                        _OperacionInfo.ResidenciaFiscal = _Row("asiResidenciaFiscal")
                    End If
                    If Not IsDBNull(_Row("asiNumRegIdTrib")) Then
                        _OperacionInfo.NumRegIdTrib = _Row("asiNumRegIdTrib")
                    End If
                    If Not IsDBNull(_Row("asiClaveUsoCFDI")) Then
                        _OperacionInfo.UsoCFDI = _Row("asiClaveUsoCFDI")
                    End If

                    ' UUID, policy folio and payment account are read with ToString().Trim(), so a
                    ' null column yields "" rather than leaving the previous value.
                    _OperacionInfo.UUID = _Row("asiUUID").ToString().Trim()
                    _OperacionInfo.cxcFolioPoliza = _Row("asiFolioPoliza").ToString().Trim()
                    _OperacionInfo.CveCtaContablePago = _Row("asiCtaContablePago").ToString().Trim()
                    If Not IsDBNull(_Row("asiPropina")) Then
                        _OperacionInfo.Propina = _Row("asiPropina")
                    End If
                    ' asiGranTotal is checked with Columns.Contains before it is read, so header
                    ' tables that lack this column still load. GranTotal then keeps its default.
                    If _DT.Columns.Contains("asiGranTotal") Then
                        If Not IsDBNull(_Row("asiGranTotal")) Then
                            _OperacionInfo.GranTotal = _Row("asiGranTotal")
                        End If
                    End If
                    ' EntregarA and its DomicilioFical are written into directly and must already
                    ' exist. Only the key, names, colonia and state are copied; other delivery
                    ' address parts are not read here.
                    If Not IsDBNull(_Row("asiEntregarClienteClave")) Then
                        _OperacionInfo.EntregarA.ClaveCliente = _Row("asiEntregarClienteClave")
                    End If
                    If Not IsDBNull(_Row("asiEntregarNombre")) Then
                        _OperacionInfo.EntregarA.NombreComercial = _Row("asiEntregarNombre")
                    End If
                    If Not IsDBNull(_Row("asiEntregarRazonSocial")) Then
                        _OperacionInfo.EntregarA.RazonSocial = _Row("asiEntregarRazonSocial")
                    End If
                    If Not IsDBNull(_Row("asiEntregarColonia")) Then
                        _OperacionInfo.EntregarA.DomicilioFical.Colonia = _Row("asiEntregarColonia")
                    End If
                    If Not IsDBNull(_Row("asiEntregarEstado")) Then
                        _OperacionInfo.EntregarA.DomicilioFical.Estado = _Row("asiEntregarEstado")
                    End If
                    If Not IsDBNull(_Row("asiNumeroRemision")) Then
                        _OperacionInfo.NumeroRemision = _Row("asiNumeroRemision")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones11")) Then
                        _OperacionInfo.Observaciones11 = _Row("asiObservaciones11")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones12")) Then
                        _OperacionInfo.Observaciones12 = _Row("asiObservaciones12")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones13")) Then
                        _OperacionInfo.Observaciones13 = _Row("asiObservaciones13")
                    End If
                    If Not IsDBNull(_Row("asiObservaciones14")) Then
                        _OperacionInfo.Observaciones14 = _Row("asiObservaciones14")
                    End If
                    ' asiContrato, when non-null, is written to Observaciones14 after
                    ' asiObservaciones14, so it takes precedence in that property.
                    If Not IsDBNull(_Row("asiContrato")) Then
                        _OperacionInfo.Observaciones14 = _Row("asiContrato")
                    End If
                    If Not IsDBNull(_Row("asiCancelado")) Then
                        ' The stored value is compared with 1: a 1 gives True, any other non-null
                        ' value gives False, and null leaves IsCancelled at its default.
                        _OperacionInfo.IsCancelled = _Row("asiCancelado") = 1
                    End If

                    ' cxcFolioPoliza is read a second time here with the same column and trimming,
                    ' so the value is unchanged; the cancellation policy folio follows the same
                    ' null-to-"" rule.
                    _OperacionInfo.cxcFolioPoliza = _Row("asiFolioPoliza").ToString().Trim()
                    _OperacionInfo.cxcFolioPolizaCanc = _Row("asiFolioPolizaCanc").ToString().Trim()

                    If Not IsDBNull(_Row("asiGenNotaAnticipo")) Then
                        ' Same rule as asiCancelado: only a stored 1 sets the flag to True.
                        _OperacionInfo.GenNotaAnticipo = _Row("asiGenNotaAnticipo") = 1
                    End If
                    If Not IsDBNull(_Row("asiPagado")) Then
                        ' asiPagado is assigned as stored, so its value must convert to the type
                        ' of EstadoPagado.
                        _OperacionInfo.EstadoPagado = _Row("asiPagado")
                    End If

                    ' cxcIDCliente and itrEmisorImpuestosLocales have other prefixes but are read
                    ' from the same row. The query touches one table, so that table must expose
                    ' these columns too.
                    If Not IsDBNull(_Row("cxcIDCliente")) Then
                        _OperacionInfo.IDCliente = _Row("cxcIDCliente")
                    End If

                    ' The asiISA columns fill the environmental-tax percentage and amount, each
                    ' only when non-null.
                    If Not IsDBNull(_Row("asiISAPorcentaje")) Then
                        _OperacionInfo.ImpSanAmbientalPorciento = _Row("asiISAPorcentaje")
                    End If
                    If Not IsDBNull(_Row("asiISAImporte")) Then
                        _OperacionInfo.ImpSanAmbientalImporte = _Row("asiISAImporte")
                    End If

                    If Not IsDBNull(_Row("itrEmisorImpuestosLocales")) Then
                        _OperacionInfo.ImpuestosLocales = _Row("itrEmisorImpuestosLocales")
                    End If

                    ' Detail lines are loaded last and receive the header object after Id, BookId,
                    ' BookName, the folio fields and the voucher type are all set. The header's
                    ' fields are therefore available to the detail loader.
                    _OperacionInfo.Detalle = GetOperacionDetalle(SerieInfo, _OperacionInfo)
                End If
            End If
            ' Returns the populated object, or Nothing when the table was Nothing or had no rows.
            Return _OperacionInfo
        Catch ex As Exception
            ' Any exception, such as a missing column, a failed conversion or a database error,
            ' reaches the caller, and no partly built object is returned.
            Throw ex
        End Try
    End Function

End Class
