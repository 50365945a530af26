' Loads one document header for a series. It looks up the series' header table name, selects the
' row whose num_doc matches the requested operation id, and copies its columns into a new
' CLS_OperacionInfo. Depending on the field, a null column either becomes a fixed placeholder
' (".", "0", a single space, an empty string, 0 or False) or leaves the property untouched. After
' the header is copied, the comprobante type is resolved from the series' operation type and the
' line detail is attached through GetOperacionDetail. When no row matches, Nothing is returned,
' and any exception is rethrown to the caller.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Namespace DataLayer
    Partial Public Class CLS_OperacionDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Only BookId, Serie and OperationType are read from SerieInfo, and only Id from
        ''' OperacionInfo. The passed OperacionInfo is not modified; a fresh object is built and
        ''' returned instead.
        ''' </summary>
        Public Function GetOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
            Try
                ' Stays Nothing unless a matching row is found, which is how a caller tells a
                ' missing document from a loaded one.
                Dim _operacion As CLS_OperacionInfo = Nothing
                ' The lookup object gets this DAO's connection string, so the table-name query
                ' runs against the same database as the select below.
                Dim _maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

                ' Obtener la tabla de la serie
                Dim HeaderTable As String = _maestra.GetHeaderTableName(SerieInfo.BookId)

                ' Obtener información del documento
                Dim _sqlstr As String = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", HeaderTable, OperacionInfo.Id)
                ' Because of select *, every column named below must exist in the header table,
                ' since indexing a DataRow by an unknown column name throws; only GranTotal is
                ' checked for presence first.
                Dim _datatable As DataTable = ExecuteDatatable(_sqlstr, Nothing, Nothing)

                ' A Nothing table and an empty result both fall through to the final return with
                ' _operacion still Nothing.
                If (Not _datatable Is Nothing) Then
                    If (_datatable.Rows.Count > 0) Then
                        ' Only the first row is used; any further rows with the same num_doc are
                        ' ignored.
                        Dim _datarow As DataRow = _datatable.Rows(0)

                        ' ExpedidoEn, Receptor with its DomicilioFical, and EntregarA are written
                        ' to directly below, so the new object must already hold non-Nothing
                        ' instances of them or those assignments throw.
                        _operacion = New CLS_OperacionInfo
                        _operacion.Id = _datarow("num_doc")
                        _operacion.FechaFactura = _datarow("fha_alta")
                        ' IIf evaluates both of its arguments, so ToString runs even on DBNull
                        ' (giving an empty string) before the check picks the placeholder. A null
                        ' payment field therefore becomes "" rather than staying empty. IIf
                        ' returns Object, which is converted implicitly to the property type on
                        ' assignment.
                        _operacion.FormaPago = IIf(Not IsDBNull(_datarow("FormaDePago")), _datarow("FormaDePago").ToString, ".")
                        _operacion.CondicionesPago = IIf(Not IsDBNull(_datarow("CondicionesPago")), _datarow("CondicionesPago").ToString, ".")
                        _operacion.MotivoDescuento = IIf(Not IsDBNull(_datarow("MotivoDescuento")), _datarow("MotivoDescuento").ToString, ".")
                        _operacion.MetodoPago = IIf(Not IsDBNull(_datarow("MetodoDePago")), _datarow("MetodoDePago").ToString, ".")
                        ' A null order number becomes the text "0", unlike the "." used for the
                        ' payment fields above.
                        _operacion.NumeroOrden = IIf(Not IsDBNull(_datarow("NoDeOrden")), _datarow("NoDeOrden").ToString, "0")
                        ' There is no null check here: DBNull.ToString returns an empty string, so
                        ' a null currency becomes "" and any surrounding spaces are trimmed.
                        _operacion.Moneda = _datarow("Moneda").ToString.Trim
                        ' Numeric columns fall back to 0 when null; non-null values pass through
                        ' the Object returned by IIf and are converted on assignment.
                        _operacion.Paridad = IIf(Not IsDBNull(_datarow("Paridad")), _datarow("Paridad"), 0)

                        ' The issuing-location text fields fall back to a single space, not an
                        ' empty string, when null, and non-null values are kept untrimmed.
                        _operacion.ExpedidoEn.Nombre = IIf(Not IsDBNull(_datarow("ExpedidoEn")), _datarow("ExpedidoEn").ToString, " ")
                        _operacion.ExpedidoEn.Calle = IIf(Not IsDBNull(_datarow("ExpCalle")), _datarow("ExpCalle").ToString, " ")
                        _operacion.ExpedidoEn.NoExterior = IIf(Not IsDBNull(_datarow("ExpNoExterior")), _datarow("ExpNoExterior").ToString, " ")
                        _operacion.ExpedidoEn.NoInterior = IIf(Not IsDBNull(_datarow("ExpNoInterior")), _datarow("ExpNoInterior").ToString, " ")
                        _operacion.ExpedidoEn.Referencia = IIf(Not IsDBNull(_datarow("ExpReferencia")), _datarow("ExpReferencia").ToString, " ")
                        _operacion.ExpedidoEn.Colonia = IIf(Not IsDBNull(_datarow("ExpColonia")), _datarow("ExpColonia").ToString, " ")
                        _operacion.ExpedidoEn.Localidad = IIf(Not IsDBNull(_datarow("ExpLocalidad")), _datarow("ExpLocalidad").ToString, " ")
                        _operacion.ExpedidoEn.Municipio = IIf(Not IsDBNull(_datarow("ExpMunicipio")), _datarow("ExpMunicipio").ToString, " ")
                        _operacion.ExpedidoEn.Estado = IIf(Not IsDBNull(_datarow("ExpEstado")), _datarow("ExpEstado").ToString, " ")
                        _operacion.ExpedidoEn.Pais = IIf(Not IsDBNull(_datarow("ExpPais")), _datarow("ExpPais").ToString, " ")
                        _operacion.ExpedidoEn.CodigoPostal = IIf(Not IsDBNull(_datarow("ExpCodigoPostal")), _datarow("ExpCodigoPostal").ToString, " ")
                        _operacion.ExpedidoEn.LugarExpedicion = IIf(Not IsDBNull(_datarow("ExpLugarExpedicion")), _datarow("ExpLugarExpedicion").ToString, " ")

                        ' The client key is trimmed and becomes "" when null, while the other
                        ' receptor fields below use a single space instead.
                        _operacion.Receptor.ClaveCliente = _datarow("ClaveCliente").ToString.Trim
                        _operacion.Receptor.RFC = IIf(Not IsDBNull(_datarow("RFC")), _datarow("RFC").ToString, " ")
                        _operacion.Receptor.NombreComercial = IIf(Not IsDBNull(_datarow("NombreComercial")), _datarow("NombreComercial").ToString, " ")
                        _operacion.Receptor.RazonSocial = IIf(Not IsDBNull(_datarow("RazonSocial")), _datarow("RazonSocial").ToString, " ")
                        _operacion.Receptor.DomicilioFical.Calle = IIf(Not IsDBNull(_datarow("Calle")), _datarow("Calle").ToString, " ")
                        _operacion.Receptor.DomicilioFical.NoExterior = IIf(Not IsDBNull(_datarow("noExterior")), _datarow("noExterior").ToString, " ")
                        _operacion.Receptor.DomicilioFical.NoInterior = IIf(Not IsDBNull(_datarow("noInterior")), _datarow("noInterior").ToString, " ")
                        _operacion.Receptor.DomicilioFical.Referencia = IIf(Not IsDBNull(_datarow("Referencia")), _datarow("Referencia").ToString, " ")
                        _operacion.Receptor.DomicilioFical.Colonia = IIf(Not IsDBNull(_datarow("Colonia")), _datarow("Colonia").ToString, " ")
                        _operacion.Receptor.DomicilioFical.Localidad = IIf(Not IsDBNull(_datarow("Localidad")), _datarow("Localidad").ToString, " ")
                        _operacion.Receptor.DomicilioFical.Municipio = IIf(Not IsDBNull(_datarow("Municipio")), _datarow("Municipio").ToString, " ")
                        _operacion.Receptor.DomicilioFical.Estado = IIf(Not IsDBNull(_datarow("Estado")), _datarow("Estado").ToString, " ")
                        _operacion.Receptor.Pais = IIf(Not IsDBNull(_datarow("Pais")), _datarow("Pais").ToString, " ")
                        _operacion.Receptor.DomicilioFical.CodigoPostal = IIf(Not IsDBNull(_datarow("CodigoPostal")), _datarow("CodigoPostal").ToString, " ")
                        ' Email is the only receptor field that falls back to an empty string
                        ' rather than a space.
                        _operacion.Receptor.Email = IIf(Not IsDBNull(_datarow("Email")), _datarow("Email").ToString, "")

                        ' These amounts are read exactly as stored and none is recomputed from the
                        ' others here; for example, TotalImporte is whatever TotalAPagar holds.
                        _operacion.Subtotal = IIf(Not IsDBNull(_datarow("TOT_importe")), _datarow("TOT_importe"), 0)
                        _operacion.DescuentoImporte = IIf(Not IsDBNull(_datarow("Descuento")), _datarow("Descuento"), 0)
                        _operacion.TasaIva = IIf(Not IsDBNull(_datarow("numIVA")), _datarow("numIVA"), 0)
                        _operacion.TotalIva = IIf(Not IsDBNull(_datarow("IvaCalculado")), _datarow("IvaCalculado"), 0)
                        _operacion.TotalImporte = IIf(Not IsDBNull(_datarow("TotalAPagar")), _datarow("TotalAPagar"), 0)
                        _operacion.IsrRetenido = IIf(Not IsDBNull(_datarow("RetencionISR")), _datarow("RetencionISR"), 0)
                        _operacion.IvaRetenido = IIf(Not IsDBNull(_datarow("RetencionIVA")), _datarow("RetencionIVA"), 0)

                        ' From here on, many fields are assigned only when the column is non-null,
                        ' so a null column leaves whatever value the new CLS_OperacionInfo already
                        ' holds for that property.
                        If Not IsDBNull(_datarow("ISHPorciento")) Then _operacion.ISHPorciento = _datarow("ISHPorciento")
                        If Not IsDBNull(_datarow("ISHImporte")) Then _operacion.ISHImporte = _datarow("ISHImporte")
                        If Not IsDBNull(_datarow("ImpLocRetenidoDesc")) Then _operacion.ImpLocRetenidoDescripcion = _datarow("ImpLocRetenidoDesc")
                        If Not IsDBNull(_datarow("ImpLocRetenidoTasa")) Then _operacion.ImpLocRetenidoTasa = _datarow("ImpLocRetenidoTasa")
                        If Not IsDBNull(_datarow("ImpLocRetenidoImporte")) Then _operacion.ImpLocRetenidoImporte = _datarow("ImpLocRetenidoImporte")
                        If Not IsDBNull(_datarow("ImpLocTrasladoDesc")) Then _operacion.ImpLocTrasladoDescripcion = _datarow("ImpLocTrasladoDesc")
                        If Not IsDBNull(_datarow("ImpLocTrasladoTasa")) Then _operacion.ImpLocTrasladoTasa = _datarow("ImpLocTrasladoTasa")
                        If Not IsDBNull(_datarow("ImpLocTrasladoImporte")) Then _operacion.ImpLocTrasladoImporte = _datarow("ImpLocTrasladoImporte")

                        ' A null IsGenerated flag reads as False, and a null control number
                        ' becomes a single space.
                        _operacion.IsGenerated = IIf(Not IsDBNull(_datarow("IsGenerated")), _datarow("IsGenerated"), False)
                        _operacion.NumeroControl = IIf(Not IsDBNull(_datarow("NoControl")), _datarow("NoControl").ToString, " ")
                        ' These three are trimmed strings that become "" when null, through
                        ' DBNull.ToString.
                        _operacion.NumCtaPago = _datarow("NumCtaPago").ToString.Trim
                        _operacion.FolioFiscalOriginal = _datarow("FolioFiscalOrig").ToString.Trim
                        _operacion.SerieFolioFiscalOriginal = _datarow("SerieFolioFiscalOrig").ToString.Trim

                        ' CDate and CDec convert the stored value and throw if it can't be
                        ' converted; that exception reaches the caller through the catch block.
                        If Not IsDBNull(_datarow("FechaFolioFiscalOrig")) Then
                            _operacion.FechaFolioFiscalOriginal = CDate(_datarow("FechaFolioFiscalOrig"))
                        End If
                        If Not IsDBNull(_datarow("MontoFolioFiscalOrig")) Then
                            _operacion.MontoFolioFiscalOriginal = CDec(_datarow("MontoFolioFiscalOrig"))
                        End If

                        ' The series letter comes from the request's SerieInfo, not from the row.
                        _operacion.FolioSerie = SerieInfo.Serie
                        ' After trimming, an empty or null folio is replaced with "0"; for
                        ' example, a stored value of three spaces trims to "" and ends up as "0".
                        _operacion.FolioNumber = _datarow("FolioNumber").ToString.Trim
                        If String.IsNullOrEmpty(_operacion.FolioNumber) Then
                            _operacion.FolioNumber = "0"
                        End If
                        ' BookId is copied from the series, and BookName records the header table
                        ' that was actually queried.
                        _operacion.BookId = SerieInfo.BookId
                        _operacion.BookName = HeaderTable

                        ' Created only when a row was found, using the same connection string as
                        ' the rest of the load.
                        Dim _tipoComprobanteBAL As New CLS_TipoComprobanteBAL With {.ConnectionString = Me.ConnectionString}

                        ' The comprobante type depends only on the series' operation type, not on
                        ' any column of the row.
                        _operacion.TipoComprobante = _tipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

                        ' No explicit conversion is used for these optional columns; the Object
                        ' value is converted implicitly to each property's type on assignment, and
                        ' a value that doesn't fit throws.
                        If Not IsDBNull(_datarow("Departamento")) Then
                            _operacion.Departamento = _datarow("Departamento")
                        End If

                        If Not IsDBNull(_datarow("CveCtaContable")) Then
                            _operacion.CveCtaContable = _datarow("CveCtaContable")
                        End If

                        If Not IsDBNull(_datarow("Observaciones")) Then
                            _operacion.Observaciones1 = _datarow("Observaciones")
                        End If
                        If Not IsDBNull(_datarow("Observaciones2")) Then
                            _operacion.Observaciones2 = _datarow("Observaciones2")
                        End If
                        If Not IsDBNull(_datarow("Observaciones3")) Then
                            _operacion.Observaciones3 = _datarow("Observaciones3")
                        End If
                        If Not IsDBNull(_datarow("Observaciones4")) Then
                            _operacion.Observaciones4 = _datarow("Observaciones4")
                        End If
                        If Not IsDBNull(_datarow("Observaciones5")) Then
                            _operacion.Observaciones5 = _datarow("Observaciones5")
                        End If
                        If Not IsDBNull(_datarow("Observaciones6")) Then
                            _operacion.Observaciones6 = _datarow("Observaciones6")
                        End If
                        If Not IsDBNull(_datarow("Observaciones7")) Then
                            _operacion.Observaciones7 = _datarow("Observaciones7")
                        End If
                        If Not IsDBNull(_datarow("Observaciones8")) Then
                            _operacion.Observaciones8 = _datarow("Observaciones8")
                        End If
                        If Not IsDBNull(_datarow("Observaciones9")) Then
                            _operacion.Observaciones9 = _datarow("Observaciones9")
                        End If
                        If Not IsDBNull(_datarow("Observaciones10")) Then
                            _operacion.Observaciones10 = _datarow("Observaciones10")
                        End If

                        If Not IsDBNull(_datarow("ExtraNumerico1")) Then
                            _operacion.ExtraNumerico1 = _datarow("ExtraNumerico1")
                        End If
                        If Not IsDBNull(_datarow("ExtraNumerico2")) Then
                            _operacion.ExtraNumerico2 = _datarow("ExtraNumerico2")
                        End If
                        If Not IsDBNull(_datarow("ExtraNumerico3")) Then
                            _operacion.ExtraNumerico3 = _datarow("ExtraNumerico3")
                        End If
                        If Not IsDBNull(_datarow("ExtraNumerico4")) Then
                            _operacion.ExtraNumerico4 = _datarow("ExtraNumerico4")
                        End If
                        If Not IsDBNull(_datarow("ExtraNumerico5")) Then
                            _operacion.ExtraNumerico5 = _datarow("ExtraNumerico5")
                        End If
                        If Not IsDBNull(_datarow("ExtraNumerico6")) Then
                            _operacion.ExtraNumerico6 = _datarow("ExtraNumerico6")
                        End If
                        If Not IsDBNull(_datarow("ExtraNumerico7")) Then
                            _operacion.ExtraNumerico7 = _datarow("ExtraNumerico7")
                        End If
                        If Not IsDBNull(_datarow("ExtraNumerico8")) Then
                            _operacion.ExtraNumerico8 = _datarow("ExtraNumerico8")
                        End If
                        If Not IsDBNull(_datarow("ExtraNumerico9")) Then
                            _operacion.ExtraNumerico9 = _datarow("ExtraNumerico9")
                        End If
                        If Not IsDBNull(_datarow("ExtraNumerico10")) Then
                            _operacion.ExtraNumerico10 = _datarow("ExtraNumerico10")
                        End If

                        If Not IsDBNull(_datarow("TipoRelacionCFDIRelacionado")) Then
                            _operacion.TipoRelacionCFDIRelacionado = _datarow("TipoRelacionCFDIRelacionado")
                        End If
                        If Not IsDBNull(_datarow("UUIDCFDIRelacionado")) Then
                            _operacion.UUIDCFDIRelacionado = _datarow("UUIDCFDIRelacionado")
                        End If

                        If Not IsDBNull(_datarow("ResidenciaFiscal")) Then
                            _operacion.ResidenciaFiscal = _datarow("ResidenciaFiscal")
                        End If
                        If Not IsDBNull(_datarow("NumRegIdTrib")) Then
                            _operacion.NumRegIdTrib = _datarow("NumRegIdTrib")
                        End If

                        If Not IsDBNull(_datarow("UsoCFDI")) Then
                            _operacion.UsoCFDI = _datarow("UsoCFDI")
                        End If

                        ' UUID, the policy folio and the payment account key are trimmed strings
                        ' that become "" when null.
                        _operacion.UUID = _datarow("UUID").ToString.Trim
                        _operacion.cxcFolioPoliza = _datarow("cxcFolioPoliza").ToString.Trim

                        _operacion.CveCtaContablePago = _datarow("CveCtaContablePago").ToString.Trim

                        If Not IsDBNull(_datarow("Propina")) Then
                            _operacion.Propina = _datarow("Propina")
                        End If

                        ' GranTotal is the only column whose presence is tested, so header tables
                        ' without it still load; when it is absent or null, the property keeps its
                        ' default.
                        If _datatable.Columns.Contains("GranTotal") Then
                            If Not IsDBNull(_datarow("GranTotal")) Then _operacion.GranTotal = _datarow("GranTotal")
                        End If

                        ' Only the key, names, colonia and state of the delivery party are read,
                        ' each only when non-null; its other address fields are not touched here.
                        If Not IsDBNull(_datarow("EntregarAClave")) Then _operacion.EntregarA.ClaveCliente = _datarow("EntregarAClave")
                        If Not IsDBNull(_datarow("EntregarANombre")) Then _operacion.EntregarA.NombreComercial = _datarow("EntregarANombre")
                        If Not IsDBNull(_datarow("EntregarARazonSocial")) Then _operacion.EntregarA.RazonSocial = _datarow("EntregarARazonSocial")
                        If Not IsDBNull(_datarow("EntregarAColonia")) Then _operacion.EntregarA.DomicilioFical.Colonia = _datarow("EntregarAColonia")
                        If Not IsDBNull(_datarow("EntregarAEstado")) Then _operacion.EntregarA.DomicilioFical.Estado = _datarow("EntregarAEstado")

                        If Not IsDBNull(_datarow("NoRemision")) Then _operacion.NumeroRemision = _datarow("NoRemision")

                        If Not IsDBNull(_datarow("Observaciones11")) Then _operacion.Observaciones11 = _datarow("Observaciones11")
                        If Not IsDBNull(_datarow("Observaciones12")) Then _operacion.Observaciones12 = _datarow("Observaciones12")
                        If Not IsDBNull(_datarow("Observaciones13")) Then _operacion.Observaciones13 = _datarow("Observaciones13")
                        If Not IsDBNull(_datarow("Observaciones14")) Then _operacion.Observaciones14 = _datarow("Observaciones14")
                        If Not IsDBNull(_datarow("Observaciones15")) Then _operacion.Observaciones15 = _datarow("Observaciones15")

                        ' The flag is True only when the stored value equals 1, so 0, 2 or any
                        ' other number gives False, and a null leaves the property unchanged.
                        If Not IsDBNull(_datarow("IsCancelled")) Then _operacion.IsCancelled = (_datarow("IsCancelled") = 1)

                        _operacion.cxcFolioPoliza = _datarow("cxcFolioPoliza").ToString.Trim
                        ' The cancellation policy folio is trimmed and becomes "" when null, like
                        ' the policy folio on the line above.
                        _operacion.cxcFolioPolizaCanc = _datarow("cxcFolioPolizaCanc").ToString.Trim

                        ' Same rule as IsCancelled: only a stored 1 yields True.
                        If Not IsDBNull(_datarow("GenNotaAnticipo")) Then _operacion.GenNotaAnticipo = (_datarow("GenNotaAnticipo") = 1)

                        If Not IsDBNull(_datarow("EstadoPagado")) Then _operacion.EstadoPagado = _datarow("EstadoPagado")

                        If Not IsDBNull(_datarow("IDCliente")) Then _operacion.IDCliente = _datarow("IDCliente")

                        If Not IsDBNull(_datarow("ImpSanAmbientalPorciento")) Then _operacion.ImpSanAmbientalPorciento = _datarow("ImpSanAmbientalPorciento")
                        If Not IsDBNull(_datarow("ImpSanAmbientalImporte")) Then _operacion.ImpSanAmbientalImporte = _datarow("ImpSanAmbientalImporte")

                        If Not IsDBNull(_datarow("ImpuestosLocales")) Then _operacion.ImpuestosLocales = _datarow("ImpuestosLocales")

                        ' Obtener cuerpo de datos
                        _operacion.Detalle = GetOperacionDetail(SerieInfo, _operacion)
                    End If
                End If

                ' Returns Nothing when no row matched. Otherwise it returns the header with
                ' Detalle already filled by GetOperacionDetail, which is called last and receives
                ' the series together with the completed header object.
                Return _operacion

            Catch ex As Exception
                ' Every exception, including a missing column or a failed conversion, is rethrown
                ' to the caller; a failure is never reported by returning Nothing.
                Throw ex
            End Try
        End Function

    End Class

End Namespace
