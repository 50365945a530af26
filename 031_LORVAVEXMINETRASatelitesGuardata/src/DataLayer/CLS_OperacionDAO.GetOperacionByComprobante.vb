' Loads one operation header by its document number from the header table that belongs to the
' given book, and maps that row onto a new CLS_OperacionInfo: payment terms, currency, issuer
' location, receiver and fiscal address, totals, federal and local taxes, related-document data
' and free-text and numeric extras. CLS_MAESTRA resolves the table name, and ExecuteDatatable from
' the base data object runs the query. When a SerieInfo is given, the method also fills the book,
' serie and folio data, looks up the document type through CLS_TipoComprobanteBAL, and attaches
' the detail lines from GetOperacionDetail. If no row matches, the caller gets Nothing.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace DataLayer
    Partial Public Class CLS_OperacionDAO
        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Returns Nothing when the header table has no row whose num_doc equals OperationId. For
        ''' example, an OperationId of 0 or less never matches, because the query also requires
        ''' num_doc &gt; 0. SerieInfo may be Nothing; the result then carries only header columns,
        ''' with no folio data, document type or detail lines.
        ''' </summary>
        Public Function GetOperacionByComprobante(ByVal SerieInfo As CLS_SerieInfo, ByVal OperationBookId As Int32, ByVal OperationId As Int32) As CLS_OperacionInfo
            Try
                Dim Operacion As CLS_OperacionInfo = Nothing
                ' The catalogue object is given this DAO's connection string, so the table-name
                ' lookup reads the same database as the query below.
                Dim MaestraDao As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                ' The book id selects which physical header table is queried; the same name is
                ' later stored as BookName when a SerieInfo is present.
                Dim HeaderTable As String = MaestraDao.GetHeaderTableName(OperationBookId)
                ' The table name and the id are placed straight into the SQL text. For example,
                ' book table H and id 57 give "select * from H where (num_doc > 0) and (num_doc =
                ' 57)".
                Dim Sql As String = String.Format("select * from {0} where (num_doc > 0) and (num_doc = {1})", HeaderTable, OperationId)
                ' Both extra arguments are Nothing, so the statement runs with no bound
                ' parameters.
                Dim DTEncabezado As DataTable = ExecuteDatatable(Sql, Nothing, Nothing)
                ' Only the first returned row is read; any further rows with the same num_doc are
                ' ignored.
                If DTEncabezado IsNot Nothing AndAlso DTEncabezado.Rows.Count > 0 Then
                    Dim Enc As DataRow = DTEncabezado.Rows(0)
                    Operacion = New CLS_OperacionInfo
                    ' Id and FechaFactura are assigned with no DBNull check, so a null num_doc or
                    ' fha_alta fails the conversion and the exception propagates.
                    Operacion.Id = Enc.Item("num_doc")
                    Operacion.FechaFactura = Enc.Item("fha_alta")
                    ' Text columns are replaced by a default when null: "." for these payment
                    ' fields and "0" for the order number. IIf evaluates both branches, which is
                    ' harmless here because DBNull.ToString returns an empty string.
                    Operacion.FormaPago = CType(IIf(Not IsDBNull(Enc.Item("FormaDePago")), Enc.Item("FormaDePago").ToString, "."), String)
                    Operacion.CondicionesPago = CType(IIf(Not IsDBNull(Enc.Item("CondicionesPago")), Enc.Item("CondicionesPago").ToString, "."), String)
                    Operacion.MotivoDescuento = CType(IIf(Not IsDBNull(Enc.Item("MotivoDescuento")), Enc.Item("MotivoDescuento").ToString, "."), String)
                    Operacion.MetodoPago = CType(IIf(Not IsDBNull(Enc.Item("MetodoDePago")), Enc.Item("MetodoDePago").ToString, "."), String)
                    Operacion.NumeroOrden = CType(IIf(Not IsDBNull(Enc.Item("NoDeOrden")), Enc.Item("NoDeOrden").ToString, "0"), String)
                    ' A null or empty Moneda, or the exact text "PESOS", becomes "MXN"; any other
                    ' value is trimmed. For example, "USD " is stored as "USD".
                    Operacion.Moneda = CType(IIf(String.IsNullOrEmpty(Enc.Item("Moneda").ToString) OrElse Enc.Item("Moneda").ToString = "PESOS", "MXN", Enc.Item("Moneda").ToString.Trim), String)
                    ' Null Paridad becomes 0 before the conversion to Decimal.
                    Operacion.Paridad = CType(IIf(Not IsDBNull(Enc.Item("Paridad")), Enc.Item("Paridad"), 0), Decimal)
                    ' UUID gets a provisional value here; the trimmed assignment further down
                    ' overwrites it.
                    Operacion.UUID = CType(IIf(Not IsDBNull(Enc.Item("UUID")), Enc.Item("UUID"), ""), String)


                    ' Issuer location fields default to a single space rather than an empty string
                    ' when the column is null.
                    Operacion.ExpedidoEn.Nombre = CType(IIf(Not IsDBNull(Enc.Item("ExpedidoEn")), Enc.Item("ExpedidoEn").ToString(), " "), String)
                    Operacion.ExpedidoEn.Calle = CType(IIf(Not IsDBNull(Enc.Item("ExpCalle")), Enc.Item("ExpCalle").ToString(), " "), String)
                    Operacion.ExpedidoEn.NoExterior = CType(IIf(Not IsDBNull(Enc.Item("ExpNoExterior")), Enc.Item("ExpNoExterior").ToString(), " "), String)
                    Operacion.ExpedidoEn.NoInterior = CType(IIf(Not IsDBNull(Enc.Item("ExpNoInterior")), Enc.Item("ExpNoInterior").ToString(), " "), String)
                    Operacion.ExpedidoEn.Referencia = CType(IIf(Not IsDBNull(Enc.Item("ExpReferencia")), Enc.Item("ExpReferencia").ToString(), " "), String)
                    Operacion.ExpedidoEn.Colonia = CType(IIf(Not IsDBNull(Enc.Item("ExpColonia")), Enc.Item("ExpColonia").ToString(), " "), String)
                    Operacion.ExpedidoEn.Localidad = CType(IIf(Not IsDBNull(Enc.Item("ExpLocalidad")), Enc.Item("ExpLocalidad").ToString(), " "), String)
                    Operacion.ExpedidoEn.Municipio = CType(IIf(Not IsDBNull(Enc.Item("ExpMunicipio")), Enc.Item("ExpMunicipio").ToString(), " "), String)
                    Operacion.ExpedidoEn.Estado = CType(IIf(Not IsDBNull(Enc.Item("ExpEstado")), Enc.Item("ExpEstado").ToString(), " "), String)
                    Operacion.ExpedidoEn.Pais = CType(IIf(Not IsDBNull(Enc.Item("ExpPais")), Enc.Item("ExpPais").ToString(), " "), String)
                    Operacion.ExpedidoEn.CodigoPostal = CType(IIf(Not IsDBNull(Enc.Item("ExpCodigoPostal")), Enc.Item("ExpCodigoPostal").ToString(), " "), String)
                    Operacion.ExpedidoEn.LugarExpedicion = CType(IIf(Not IsDBNull(Enc.Item("ExpLugarExpedicion")), Enc.Item("ExpLugarExpedicion").ToString(), " "), String)

                    'receptor
                    Operacion.Receptor.ClaveCliente = Enc.Item("ClaveCliente").ToString.Trim
                    ' Receiver text fields also default to a single space. Email below is the
                    ' exception and defaults to an empty string.
                    Operacion.Receptor.RFC = CType(IIf(Not IsDBNull(Enc.Item("RFC")), Enc.Item("RFC").ToString, " "), String)
                    Operacion.Receptor.NombreComercial = CType(IIf(Not IsDBNull(Enc.Item("NombreComercial")), Enc.Item("NombreComercial").ToString, " "), String)
                    Operacion.Receptor.RazonSocial = CType(IIf(Not IsDBNull(Enc.Item("RazonSocial")), Enc.Item("RazonSocial").ToString, " "), String)
                    Operacion.Receptor.DomicilioFical.Calle = CType(IIf(Not IsDBNull(Enc.Item("Calle")), Enc.Item("Calle").ToString, " "), String)
                    Operacion.Receptor.DomicilioFical.NoExterior = CType(IIf(Not IsDBNull(Enc.Item("noExterior")), Enc.Item("noExterior").ToString, " "), String)
                    Operacion.Receptor.DomicilioFical.NoInterior = CType(IIf(Not IsDBNull(Enc.Item("noInterior")), Enc.Item("noInterior").ToString, " "), String)
                    Operacion.Receptor.DomicilioFical.Referencia = CType(IIf(Not IsDBNull(Enc.Item("Referencia")), Enc.Item("Referencia").ToString, " "), String)
                    Operacion.Receptor.DomicilioFical.Colonia = CType(IIf(Not IsDBNull(Enc.Item("Colonia")), Enc.Item("Colonia").ToString, " "), String)
                    Operacion.Receptor.DomicilioFical.Localidad = CType(IIf(Not IsDBNull(Enc.Item("Localidad")), Enc.Item("Localidad").ToString, " "), String)
                    Operacion.Receptor.DomicilioFical.Municipio = CType(IIf(Not IsDBNull(Enc.Item("Municipio")), Enc.Item("Municipio").ToString, " "), String)
                    Operacion.Receptor.DomicilioFical.Estado = CType(IIf(Not IsDBNull(Enc.Item("Estado")), Enc.Item("Estado").ToString, " "), String)
                    ' The country is stored on the receiver itself, not on its DomicilioFical
                    ' address object.
                    Operacion.Receptor.Pais = CType(IIf(Not IsDBNull(Enc.Item("Pais")), Enc.Item("Pais").ToString, " "), String)
                    Operacion.Receptor.DomicilioFical.CodigoPostal = CType(IIf(Not IsDBNull(Enc.Item("CodigoPostal")), Enc.Item("CodigoPostal").ToString, " "), String)
                    Operacion.Receptor.Email = CType(IIf(Not IsDBNull(Enc.Item("Email")), Enc.Item("Email").ToString, ""), String)
                    ' Amount columns default to 0 when null. TOT_importe feeds Subtotal and
                    ' TotalAPagar feeds TotalImporte.
                    Operacion.Subtotal = CType(IIf(Not IsDBNull(Enc.Item("TOT_importe")), Enc.Item("TOT_importe"), 0), Decimal)
                    Operacion.DescuentoImporte = CType(IIf(Not IsDBNull(Enc.Item("Descuento")), Enc.Item("Descuento"), 0), Decimal)
                    Operacion.TasaIva = CType(IIf(Not IsDBNull(Enc.Item("numIVA")), Enc.Item("numIVA"), 0), Decimal)
                    Operacion.TotalIva = CType(IIf(Not IsDBNull(Enc.Item("IvaCalculado")), Enc.Item("IvaCalculado"), 0), Decimal)
                    'Total del comprobante
                    Operacion.TotalImporte = CType(IIf(Not IsDBNull(Enc.Item("TotalAPagar")), Enc.Item("TotalAPagar"), 0), Decimal)
                    'Totales retenidos
                    Operacion.IsrRetenido = CType(IIf(Not IsDBNull(Enc.Item("RetencionISR")), Enc.Item("RetencionISR"), 0), Decimal)
                    ' Retained ISR and IVA follow the same rule: a null column gives 0.
                    Operacion.IvaRetenido = CType(IIf(Not IsDBNull(Enc.Item("RetencionIVA")), Enc.Item("RetencionIVA"), 0), Decimal)
                    'ISH

                    If Not IsDBNull(Enc.Item("ISHPorciento")) Then
                        Operacion.ISHPorciento = CType(Enc.Item("ISHPorciento"), Decimal)
                    End If

                    If Not IsDBNull(Enc.Item("ISHImporte")) Then
                        Operacion.ISHImporte = CType(Enc.Item("ISHImporte"), Decimal)
                    End If

                    'Impuestos locales

                    If Not IsDBNull(Enc.Item("ImpLocRetenidoDesc")) Then
                        Operacion.ImpLocRetenidoDescripcion = CType(Enc.Item("ImpLocRetenidoDesc"), String)
                    End If

                    If Not IsDBNull(Enc.Item("ImpLocRetenidoTasa")) Then
                        Operacion.ImpLocRetenidoTasa = CType(Enc.Item("ImpLocRetenidoTasa"), Decimal)
                    End If

                    If Not IsDBNull(Enc.Item("ImpLocRetenidoImporte")) Then
                        Operacion.ImpLocRetenidoImporte = CType(Enc.Item("ImpLocRetenidoImporte"), Decimal)
                    End If

                    If Not IsDBNull(Enc.Item("ImpLocTrasladoDesc")) Then
                        Operacion.ImpLocTrasladoDescripcion = CType(Enc.Item("ImpLocTrasladoDesc"), String)
                    End If

                    If Not IsDBNull(Enc.Item("ImpLocTrasladoTasa")) Then
                        Operacion.ImpLocTrasladoTasa = CType(Enc.Item("ImpLocTrasladoTasa"), Decimal)
                    End If

                    If Not IsDBNull(Enc.Item("ImpLocTrasladoImporte")) Then
                        Operacion.ImpLocTrasladoImporte = CType(Enc.Item("ImpLocTrasladoImporte"), Decimal)
                    End If
                    Operacion.IsGenerated = CType(IIf(Not IsDBNull(Enc.Item("IsGenerated")), Enc.Item("IsGenerated"), False), Boolean)
                    ' A null NoControl leaves NumeroControl as Nothing, unlike most other text
                    ' fields, which get a placeholder.
                    Operacion.NumeroControl = CType(IIf(Not IsDBNull(Enc.Item("NoControl")), Enc.Item("NoControl").ToString, Nothing), String)
                    ' These three columns go through ToString and Trim with no null check, so a
                    ' null value becomes an empty string.
                    Operacion.NumCtaPago = Enc.Item("NumCtaPago").ToString.Trim
                    Operacion.FolioFiscalOriginal = Enc.Item("FolioFiscalOrig").ToString.Trim
                    Operacion.SerieFolioFiscalOriginal = Enc.Item("SerieFolioFiscalOrig").ToString.Trim

                    ' The original folio date and amount are copied only when present, with no
                    ' explicit conversion.
                    If Not IsDBNull(Enc.Item("FechaFolioFiscalOrig")) Then
                        Operacion.FechaFolioFiscalOriginal = Enc.Item("FechaFolioFiscalOrig")
                    End If

                    If Not IsDBNull(Enc.Item("MontoFolioFiscalOrig")) Then
                        Operacion.MontoFolioFiscalOriginal = Enc.Item("MontoFolioFiscalOrig")
                    End If

                    Operacion.Observaciones1 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones").ToString), Enc.Item("Observaciones").ToString, ""), String)
                    Operacion.Observaciones2 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones2").ToString), Enc.Item("Observaciones2").ToString, ""), String)
                    Operacion.Observaciones3 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones3").ToString), Enc.Item("Observaciones3").ToString, ""), String)
                    Operacion.Observaciones4 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones4").ToString), Enc.Item("Observaciones4").ToString, ""), String)
                    Operacion.Observaciones5 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones5").ToString), Enc.Item("Observaciones5").ToString, ""), String)
                    Operacion.Observaciones10 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones10").ToString), Enc.Item("Observaciones10").ToString, ""), String)

                    ' Each extra numeric field is converted to Decimal only when its column is
                    ' non-null.
                    If Not IsDBNull(Enc.Item("ExtraNumerico1")) Then
                        Operacion.ExtraNumerico1 = CType(Enc.Item("ExtraNumerico1"), Decimal)
                    End If
                    If Not IsDBNull(Enc.Item("ExtraNumerico2")) Then
                        Operacion.ExtraNumerico2 = CType(Enc.Item("ExtraNumerico2"), Decimal)
                    End If
                    If Not IsDBNull(Enc.Item("ExtraNumerico3")) Then
                        Operacion.ExtraNumerico3 = CType(Enc.Item("ExtraNumerico3"), Decimal)
                    End If
                    If Not IsDBNull(Enc.Item("ExtraNumerico4")) Then
                        Operacion.ExtraNumerico4 = CType(Enc.Item("ExtraNumerico4"), Decimal)
                    End If
                    If Not IsDBNull(Enc.Item("ExtraNumerico5")) Then
                        Operacion.ExtraNumerico5 = CType(Enc.Item("ExtraNumerico5"), Decimal)
                    End If
                    If Not IsDBNull(Enc.Item("ExtraNumerico10")) Then
                        Operacion.ExtraNumerico10 = CType(Enc.Item("ExtraNumerico10"), Decimal)
                    End If

                    ' With no SerieInfo, the book name, serie, folio number, book id and document
                    ' type are left unset.
                    If Not IsNothing(SerieInfo) Then
                        Operacion.BookName = HeaderTable
                        Operacion.FolioSerie = SerieInfo.Serie
                        Operacion.FolioNumber = CType(IIf(Not IsDBNull(Enc.Item("FolioNumber").ToString), Enc.Item("FolioNumber").ToString, 0), String)
                        ' BookId comes from SerieInfo, not from the OperationBookId argument that
                        ' picked the table.
                        Operacion.BookId = SerieInfo.BookId
                        ' The document-type lookup uses the same connection string and is keyed by
                        ' the serie's OperationType.
                        Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                        Operacion.TipoComprobante = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                    End If

                    If Not IsDBNull(Enc.Item("Departamento")) Then
                        Operacion.Departamento = CType(Enc.Item("Departamento"), String)
                    End If

                    If Not IsDBNull(Enc.Item("CveCtaContable")) Then
                        Operacion.CveCtaContable = CType(Enc.Item("CveCtaContable"), String)
                    End If

                    If Not IsDBNull(Enc.Item("PDFFile")) Then
                        Operacion.PDFFile = CType(Enc.Item("PDFFile"), String)
                    End If

                    If Not IsDBNull(Enc.Item("TipoRelacionCFDIRelacionado")) Then
                        Operacion.TipoRelacionCFDIRelacionado = CType(Enc.Item("TipoRelacionCFDIRelacionado"), String)
                    End If

                    If Not IsDBNull(Enc.Item("UUIDCFDIRelacionado")) Then
                        Operacion.UUIDCFDIRelacionado = CType(Enc.Item("UUIDCFDIRelacionado"), String)
                    End If

                    If Not IsDBNull(Enc.Item("ResidenciaFiscal")) Then
                        Operacion.ResidenciaFiscal = CType(Enc.Item("ResidenciaFiscal"), String)
                    End If

                    If Not IsDBNull(Enc.Item("NumRegIdTrib")) Then
                        Operacion.NumRegIdTrib = CType(Enc.Item("NumRegIdTrib"), String)
                    End If

                    If Not IsDBNull(Enc.Item("UsoCFDI")) Then
                        Operacion.UsoCFDI = CType(Enc.Item("UsoCFDI"), String)
                    End If
                    ' This trimmed read replaces the UUID set earlier. A null UUID becomes an
                    ' empty string.
                    Operacion.UUID = Enc.Item("UUID").ToString.Trim
                    Operacion.cxcFolioPoliza = Enc.Item("cxcFolioPoliza").ToString.Trim
                    Operacion.CveCtaContablePago = Enc.Item("CveCtaContablePago").ToString.Trim
                    ' Propina is copied only when present; like every column read by name here, it
                    ' must exist in the header table or DataRow.Item throws.
                    If Not IsDBNull(Enc.Item("Propina")) Then
                        Operacion.Propina = CType(Enc.Item("Propina"), Decimal)
                    End If

                    ' GranTotal is the only column whose existence is checked first, so header
                    ' tables without it are still read and the property stays unset.
                    If (Enc.Table.Columns.Contains("GranTotal")) Then
                        If Not IsDBNull(Enc.Item("GranTotal")) Then
                            Operacion.GranTotal = CType(Enc.Item("GranTotal"), Decimal)
                        End If
                    End If

                    Operacion.Observaciones11 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones11").ToString), Enc.Item("Observaciones11").ToString, ""), String)
                    Operacion.Observaciones12 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones12").ToString), Enc.Item("Observaciones12").ToString, ""), String)
                    Operacion.Observaciones13 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones13").ToString), Enc.Item("Observaciones13").ToString, ""), String)
                    Operacion.Observaciones14 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones14").ToString), Enc.Item("Observaciones14").ToString, ""), String)
                    Operacion.Observaciones15 = CType(IIf(Not IsDBNull(Enc.Item("Observaciones15").ToString), Enc.Item("Observaciones15").ToString, ""), String)

                    If (Not IsDBNull(Enc.Item("GenNotaAnticipo"))) Then
                        ' The flag is True only when the stored value equals 1; any other non-null
                        ' value gives False.
                        Operacion.GenNotaAnticipo = CType(IIf(Enc.Item("GenNotaAnticipo") = 1, True, False), Boolean)
                    End If

                    If (Not IsDBNull(Enc.Item("EstadoPagado"))) Then
                        ' EstadoPagado and IDCliente are converted to Integer, so a non-numeric
                        ' value fails the conversion and the exception propagates.
                        Operacion.EstadoPagado = CType(Enc.Item("EstadoPagado"), Integer)
                    End If

                    If (Not IsDBNull(Enc.Item("IDCliente"))) Then
                        Operacion.IDCliente = CType(Enc.Item("IDCliente"), Integer)
                    End If

                    ' Both environmental tax columns are optional and are copied only when
                    ' non-null.
                    If (Not IsDBNull(Enc.Item("ImpSanAmbientalPorciento"))) Then
                        Operacion.ImpSanAmbientalPorciento = CType(Enc.Item("ImpSanAmbientalPorciento"), Decimal)
                    End If

                    If (Not IsDBNull(Enc.Item("ImpSanAmbientalImporte"))) Then
                        Operacion.ImpSanAmbientalImporte = CType(Enc.Item("ImpSanAmbientalImporte"), Decimal)
                    End If

                    If (Not IsDBNull(Enc.Item("ImpuestosLocales"))) Then
                        Operacion.ImpuestosLocales = CType(Enc.Item("ImpuestosLocales"), String)
                    End If


                    ' The detail lines are loaded last, and GetOperacionDetail receives the
                    ' operation with all header fields already filled. It runs only when a
                    ' SerieInfo is available.
                    If Not IsNothing(SerieInfo) Then
                        Operacion.Detalle = GetOperacionDetail(SerieInfo, Operacion)
                    End If
                End If
                ' Nothing is returned when the query gave no row; otherwise the populated
                ' operation is returned.
                Return Operacion
            Catch ex As Exception
                ' Any failure is passed to the caller, including a missing column, a failed
                ' conversion or an error in the lookups; no partial result is returned.
                Throw ex
            End Try
        End Function
    End Class
End Namespace
