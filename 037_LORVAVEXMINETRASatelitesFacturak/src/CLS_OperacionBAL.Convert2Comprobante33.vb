' Builds a CFDI 3.3 invoice object (Cfd33.Comprobante) from an operation, its issuing company and
' addenda data. Header fields are filled first. Each detail line not marked as excluded then
' becomes a Concepto with its own transferred and withheld tax nodes, and the same amounts are
' folded into document-level tax summaries keyed by tax code. Local taxes and the optional
' complements (detallista, partial services, foreign trade, INE, notaries, used vehicles) are
' attached next through other members of the partial class and DAOs. Finally subtotal, discount
' and total are recomputed from the rounded line values, and a cent-by-cent loop adjusts line IVA
' amounts to close any gap with the stored total.
Imports CFDLib.Entities
Imports CFDLib.Entities.Cfd33
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer

Partial Public Class CLS_OperacionBAL



    ''' <summary>
    ''' Besides the two checks below, EmisorInfo, OperacionInfo.Receptor, ExpedidoEn,
    ''' TipoComprobante and Moneda are dereferenced without checks, so they must be set. Every
    ''' failure, including these two checks, ends up as an Exception whose message starts with
    ''' "CLS_OperacionBAL.Convert2Comprobante33: ".
    ''' </summary>
    Public Function Convert2Comprobante33(OperacionInfo As CLS_OperacionInfo, EmisorInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo, AddendaInfo As CLS_AddendaInfo) As Cfd33.Comprobante
        Dim Comprobante As Cfd33.Comprobante = Nothing

        Try
            If OperacionInfo Is Nothing Then Throw New Exception("No recibí un objeto OperacionInfo")
            If OperacionInfo.Detalle Is Nothing OrElse OperacionInfo.Detalle.Count <= 0 Then Throw New Exception("No se han indicado conceptos [DETALLE] para la factura.")

            Dim VatxCatxTransfered As New Hashtable
            Comprobante = New Cfd33.Comprobante
            With Comprobante
                ' Version is only assigned when the configured version is CFDI_3_3; any other
                ' configured value leaves it at whatever the Comprobante defaults to.
                Select Case gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFDI_3_3
                        .Version = "3.3"
                End Select
                ' The default date is the calendar day of InvoiceDate combined with the current
                ' clock time, so the issue time is always the moment of conversion.
                .Fecha = New DateTime(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)
                ' FechaFactura replaces that default only when it lies within the last 72 hours
                ' and is not in the future. A midnight value gets the current time attached: with
                ' now at 15:30:10 and FechaFactura yesterday 00:00:00, Fecha becomes yesterday
                ' 15:30:10. A value with its own time is used as is, and older or future values
                ' keep the InvoiceDate-based default.
                If OperacionInfo.FechaFactura <= Now AndAlso OperacionInfo.FechaFactura >= Now.AddHours(-72) Then
                    If OperacionInfo.FechaFactura.Hour = 0 AndAlso OperacionInfo.FechaFactura.Minute = 0 AndAlso OperacionInfo.FechaFactura.Second = 0 Then
                        .Fecha = New DateTime(OperacionInfo.FechaFactura.Year, OperacionInfo.FechaFactura.Month, OperacionInfo.FechaFactura.Day, Now.Hour, Now.Minute, Now.Second)
                    Else
                        .Fecha = OperacionInfo.FechaFactura
                    End If
                End If

                ' Optional strings are copied only when non-null so the attribute stays unset
                ' otherwise; Moneda and ExpedidoEn.CodigoPostal are trimmed unconditionally and
                ' must not be Nothing.
                If OperacionInfo.FormaPago IsNot Nothing Then .FormaPago = OperacionInfo.FormaPago
                ' SubTotal and Descuento set here are provisional; both are overwritten near the
                ' end with the sums of the rounded line values.
                .SubTotal = OperacionInfo.Subtotal
                If OperacionInfo.DescuentoImporte > 0 Then .Descuento = OperacionInfo.DescuentoImporte
                .Moneda = OperacionInfo.Moneda.Trim
                If OperacionInfo.Paridad > 0 Then .TipoCambio = OperacionInfo.Paridad
                ' Total is copied in the operation's own currency and is only divided by Paridad
                ' after all lines are processed.
                .Total = OperacionInfo.TotalImporte
                ' Each TypeCFD value maps to its one-letter voucher type; a value not listed
                ' leaves TipoDeComprobante unset, and "T" also triggers the zeroing of amounts at
                ' the end.
                Select Case OperacionInfo.TipoComprobante.TipoCfd
                    Case TypeCFD.Ingreso : .TipoDeComprobante = "I"
                    Case TypeCFD.Egreso : .TipoDeComprobante = "E"
                    Case TypeCFD.Traslado : .TipoDeComprobante = "T"
                    Case TypeCFD.Nomina : .TipoDeComprobante = "N"
                    Case TypeCFD.Pago : .TipoDeComprobante = "P"
                End Select
                If OperacionInfo.MetodoPago IsNot Nothing Then .MetodoPago = OperacionInfo.MetodoPago.Trim
                .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim

                ' The CfdiRelacionados container is always created, but it is only filled when
                ' both the relation type and the related list are non-empty.
                .CfdiRelacionados = New CFDLib.Entities.Cfd33.CfdiRelacionados
                If Not String.IsNullOrEmpty(OperacionInfo.TipoRelacionCFDIRelacionado) AndAlso Not String.IsNullOrEmpty(OperacionInfo.UUIDCFDIRelacionado) Then
                    .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim

                    If OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                        Dim lstCfdiRelacionado As New List(Of CFDLib.Entities.Cfd33.CfdiRelacionado)
                        Dim lstUUIDs As New List(Of String)
                        ' The related list is comma-separated and entries are not trimmed before
                        ' the length check below, so "A, B" yields a second entry with a leading
                        ' space.
                        lstUUIDs = OperacionInfo.UUIDCFDIRelacionado.Split(","c).ToList

                        '2018-05-23:SE BUSCA POR NO CONTROL EN LUGAR DE UUID
                        For Each UUID In lstUUIDs
                            ' Entries shorter than 36 characters (the length of a UUID in its
                            ' usual hyphenated text form) are treated as control numbers and
                            ' resolved through m_OperacionDAO.GetUUIDByNoControl with BookSeries.
                            ' An unresolved control number throws and aborts the whole conversion,
                            ' while longer entries are taken as UUIDs after trimming.
                            If UUID.Length < 36 Then
                                Dim X As String = m_OperacionDAO.GetUUIDByNoControl(UUID, BookSeries)
                                If Not String.IsNullOrEmpty(X) Then
                                    lstCfdiRelacionado.Add(New CFDLib.Entities.Cfd33.CfdiRelacionado With {.UUID = X.Trim})
                                Else
                                    Throw New Exception("No encontré ninguna factura con el número de control :" & UUID)
                                End If
                            Else
                                lstCfdiRelacionado.Add(New CFDLib.Entities.Cfd33.CfdiRelacionado With {.UUID = UUID.Trim})
                            End If
                        Next
                        .CfdiRelacionados.CfdiRelacionado = lstCfdiRelacionado
                    End If
                End If

                .Emisor = New Cfd33.Emisor
                ' The RFC and name come from the company passed in, but RegimenFiscal comes from
                ' the global configuration.
                .Emisor.Rfc = EmisorInfo.Rfc
                .Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim
                If EmisorInfo.RazonSocial IsNot Nothing Then .Emisor.Nombre = EmisorInfo.RazonSocial

                .Receptor = New Cfd33.Receptor
                .Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim
                If OperacionInfo.Receptor.RazonSocial IsNot Nothing Then .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim
                If OperacionInfo.ResidenciaFiscal IsNot Nothing Then .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim
                If OperacionInfo.NumRegIdTrib IsNot Nothing Then .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib
                If OperacionInfo.UsoCFDI IsNot Nothing Then .Receptor.UsoCFDI = OperacionInfo.UsoCFDI.Trim

                ' Document-level tax lists start empty so the line loop can search them by tax
                ' code and append the first node for each code.
                .Conceptos = New Cfd33.Conceptos
                .Conceptos.Concepto = New List(Of Cfd33.Concepto)
                .Impuestos = New Cfd33.Impuestos
                .Impuestos.Traslados = New Cfd33.Traslados
                .Impuestos.Traslados.Traslado = New List(Of Cfd33.Traslado)
                .Impuestos.Retenciones = New Cfd33.Retenciones
                .Impuestos.Retenciones.Retencion = New List(Of Cfd33.Retencion)
                ' Subtotal and TotalDescuento accumulate each line's rounded amounts, in the
                ' converted currency, and later replace the header SubTotal and Descuento.
                Dim Subtotal As Double = 0
                Dim TotalDescuento As Double = 0
                For Each DetalleInfo In OperacionInfo.Detalle
                    ' Excluded lines produce no concept and add nothing to the subtotal, discount
                    ' or tax totals.
                    If DetalleInfo.ExcluirDelCFD Then Continue For

                    Dim Concepto As New Cfd33.Concepto
                    With Concepto
                        .ClaveProdServ = DetalleInfo.ClaveProdServ.Trim
                        If DetalleInfo.Identificacion IsNot Nothing Then .NoIdentificacion = DetalleInfo.Identificacion
                        ' Importe is recomputed as Cantidad times ValorUnitario rather than taken
                        ' from DetalleInfo.Importe, while the tax amounts further down come from
                        ' the stored DetalleInfo values.
                        .Cantidad = Convert.ToDouble(DetalleInfo.Cantidad)
                        .ClaveUnidad = DetalleInfo.ClaveUnidad.Trim
                        If DetalleInfo.Unidades IsNot Nothing Then .Unidad = DetalleInfo.Unidades
                        .Descripcion = DetalleInfo.Descripcion

                        .ValorUnitario = Convert.ToDouble(DetalleInfo.ValorUnitario)
                        .Importe = .Cantidad * .ValorUnitario


                        If DetalleInfo.DescuentoImporte > 0 Then .Descuento = DetalleInfo.DescuentoImporte

                        ' Any Moneda other than PESOS or MXN (case-insensitive) is treated as
                        ' foreign and the line amounts are divided by Paridad after Importe is
                        ' computed. For example, Cantidad 3, ValorUnitario 100 and Paridad 20 give
                        ' Importe 300, which becomes 15, and ValorUnitario becomes 5.
                        If String.Compare(OperacionInfo.Moneda, "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda, "MXN", True) <> 0 Then
                            .ValorUnitario = .ValorUnitario / OperacionInfo.Paridad
                            .Descuento = .Descuento / OperacionInfo.Paridad
                            .Importe = .Importe / OperacionInfo.Paridad
                        End If
                        ' The discount is rounded AwayFromZero to NoDecimalesCFD, whereas tax
                        ' amounts below use ToEven. With two decimals, 0.125 becomes 0.13 here but
                        ' would become 0.12 under ToEven.
                        TotalDescuento += Convert.ToDouble(Math.Round(.Descuento, gGeneralConfig.NoDecimalesCFD, MidpointRounding.AwayFromZero))


                        ' Importe is rounded before being added, so Subtotal equals the sum of the
                        ' Importe values written on the concepts.
                        .Importe = Math.Round(.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.AwayFromZero)
                        Subtotal += .Importe

                        ' Each concept gets its own empty tax lists, filled by the IEPS, IVA and
                        ' withholding blocks below in that order.
                        .Impuestos = New Cfd33.Impuestos
                        .Impuestos.Traslados = New Cfd33.Traslados
                        .Impuestos.Traslados.Traslado = New List(Of Cfd33.Traslado)
                        .Impuestos.Retenciones = New Cfd33.Retenciones
                        .Impuestos.Retenciones.Retencion = New List(Of Cfd33.Retencion)

                        ' The line's stored tax amounts are copied into a separate object, so the
                        ' currency division below changes the copy and leaves DetalleInfo
                        ' untouched.
                        Dim _VatOperationDTInfo As New CLS_OperacionDetalleInfo
                        _VatOperationDTInfo.Importe = DetalleInfo.Importe
                        _VatOperationDTInfo.IvaImporte = DetalleInfo.IvaImporte
                        _VatOperationDTInfo.IepsImporte = DetalleInfo.IepsImporte
                        _VatOperationDTInfo.IepsRetImporte = DetalleInfo.IepsRetImporte
                        _VatOperationDTInfo.ISRRetImporte = DetalleInfo.ISRRetImporte
                        _VatOperationDTInfo.IVARetImporte = DetalleInfo.IVARetImporte
                        _VatOperationDTInfo.DescuentoImporte = DetalleInfo.DescuentoImporte

                        If String.Compare(OperacionInfo.Moneda, "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda, "MXN", True) <> 0 Then
                            _VatOperationDTInfo.Importe = _VatOperationDTInfo.Importe / OperacionInfo.Paridad
                            _VatOperationDTInfo.IvaImporte = _VatOperationDTInfo.IvaImporte / OperacionInfo.Paridad
                            _VatOperationDTInfo.IepsImporte = _VatOperationDTInfo.IepsImporte / OperacionInfo.Paridad
                            _VatOperationDTInfo.IepsRetImporte = _VatOperationDTInfo.IepsRetImporte / OperacionInfo.Paridad
                            _VatOperationDTInfo.ISRRetImporte = _VatOperationDTInfo.ISRRetImporte / OperacionInfo.Paridad
                            _VatOperationDTInfo.IVARetImporte = _VatOperationDTInfo.IVARetImporte / OperacionInfo.Paridad
                            _VatOperationDTInfo.DescuentoImporte = _VatOperationDTInfo.DescuentoImporte / OperacionInfo.Paridad
                        End If

                        ' _iepsImporte carries the rounded IEPS amount into the IVA base; it stays
                        ' 0 when no IEPS node is produced or the IEPS amount is not positive.
                        Dim _iepsImporte As Double = 0
                        ' An IEPS node is considered when the amount is positive or when
                        ' TipoIEPSTrasladado is set to something other than "0", so a typed line
                        ' with a zero amount still produces a node.
                        If _VatOperationDTInfo.IepsImporte > 0 OrElse (Not String.IsNullOrEmpty(DetalleInfo.TipoIEPSTrasladado) AndAlso DetalleInfo.TipoIEPSTrasladado <> "0") Then
                            Dim TrasladoIeps As New Cfd33.Traslado
                            ' The IEPS base is the concept Importe minus the converted discount; a
                            ' zero or negative base produces no node and adds nothing to the
                            ' totals.
                            TrasladoIeps.Base = .Importe - _VatOperationDTInfo.DescuentoImporte
                            If TrasladoIeps.Base > 0 Then
                                TrasladoIeps.Impuesto = "003"
                                ' With no explicit type, a positive IepsPorcentaje means Tasa and
                                ' otherwise Cuota. Type values other than "1", "2" and "3" leave
                                ' TipoFactor unset.
                                If String.IsNullOrEmpty(DetalleInfo.TipoIEPSTrasladado) Then
                                    TrasladoIeps.TipoFactor = IIf(DetalleInfo.IepsPorcentaje > 0, "Tasa", "Cuota")
                                Else
                                    If String.Compare(DetalleInfo.TipoIEPSTrasladado, "1", True) = 0 Then 'Tasa
                                        TrasladoIeps.TipoFactor = "Tasa"
                                    ElseIf String.Compare(DetalleInfo.TipoIEPSTrasladado, "2", True) = 0 Then 'Cuota
                                        TrasladoIeps.TipoFactor = "Cuota"
                                    ElseIf String.Compare(DetalleInfo.TipoIEPSTrasladado, "3", True) = 0 Then 'Exento
                                        TrasladoIeps.TipoFactor = "Exento"
                                    End If
                                End If
                                ' For Cuota the factor is derived as amount over base: IEPS 30 on
                                ' a base of 600 gives 0.05. Every other factor uses the percentage
                                ' over 100, so 8 gives 0.08.
                                If TrasladoIeps.TipoFactor = "Cuota" Then
                                    TrasladoIeps.TasaOCuota = _VatOperationDTInfo.IepsImporte / TrasladoIeps.Base
                                Else
                                    TrasladoIeps.TasaOCuota = DetalleInfo.IepsPorcentaje / 100
                                End If
                                ' The node's Importe is only set when the amount is positive, and
                                ' the rounded value is what flows into the IVA base and the
                                ' totals.
                                If _VatOperationDTInfo.IepsImporte > 0 Then
                                    TrasladoIeps.Importe = Math.Round(_VatOperationDTInfo.IepsImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)
                                    _iepsImporte = TrasladoIeps.Importe
                                End If

                                'Sumarizar los valores en el comprobante
                                Comprobante.Impuestos.TotalImpuestosTraslados += TrasladoIeps.Importe

                                ' Document-level summaries are keyed only by tax code. The first
                                ' line with that code creates a node copying its factor and rate,
                                ' and later lines only add their Importe, so lines with different
                                ' rates share one node carrying the first rate. An Exento first
                                ' line is not added, which lets the next line of that code create
                                ' the node. TotalImpuestosTraslados grows in every case.
                                If Comprobante.Impuestos.Traslados.Traslado.Where(Function(item) item.Impuesto = "003").Count > 0 Then
                                    Comprobante.Impuestos.Traslados.Traslado.Where(Function(item) item.Impuesto = "003").First.Importe += TrasladoIeps.Importe
                                Else
                                    Dim _TrasladoIeps As New Cfd33.Traslado
                                    _TrasladoIeps.Impuesto = "003" 'IEPS
                                    _TrasladoIeps.TipoFactor = TrasladoIeps.TipoFactor
                                    _TrasladoIeps.TasaOCuota = TrasladoIeps.TasaOCuota
                                    _TrasladoIeps.Importe = TrasladoIeps.Importe
                                    If String.Compare(_TrasladoIeps.TipoFactor, "Exento", True) <> 0 Then _
                                        Comprobante.Impuestos.Traslados.Traslado.Add(_TrasladoIeps)
                                End If

                                ' The line-level node is attached even when its factor is Exento.
                                .Impuestos.Traslados.Traslado.Add(TrasladoIeps)
                            End If
                        End If

                        ' An IVA node is produced when the line has a positive IVA rate, when
                        ' AppendTaxAlways is on, or when TipoIVATrasladado is "3" (exempt).
                        If DetalleInfo.IvaPorciento > 0 OrElse (gGeneralConfig.AppendTaxAlways = True OrElse (Not String.IsNullOrEmpty(DetalleInfo.TipoIVATrasladado) AndAlso String.Compare(DetalleInfo.TipoIVATrasladado, "3", True) = 0)) Then
                            Dim TrasladoIva As New Cfd33.Traslado
                            TrasladoIva.Importe = 0
                            TrasladoIva.TasaOCuota = 0
                            TrasladoIva.Base = (Math.Round(.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) + Math.Round(_iepsImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) - Math.Round(_VatOperationDTInfo.DescuentoImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven))
                            ' The IVA base is the rounded amount plus the rounded IEPS minus the
                            ' rounded discount. A positive BaseGravada, converted by Paridad for
                            ' foreign currency, replaces the concept Importe in this sum. For
                            ' example, Importe 1000, IEPS 80 and discount 50 give a base of 1030.
                            If DetalleInfo.BaseGravada > 0 Then
                                Dim _BaseXConcepto As Decimal = DetalleInfo.BaseGravada
                                If String.Compare(OperacionInfo.Moneda, "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda, "MXN", True) <> 0 Then _BaseXConcepto = _BaseXConcepto / OperacionInfo.Paridad
                                TrasladoIva.Base = Math.Round(_BaseXConcepto, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) + Math.Round(_iepsImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) - Math.Round(_VatOperationDTInfo.DescuentoImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)
                            Else
                                TrasladoIva.Base = Math.Round(.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) + Math.Round(_iepsImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) - Math.Round(_VatOperationDTInfo.DescuentoImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)
                            End If

                            If TrasladoIva.Base > 0 Then
                                TrasladoIva.Impuesto = "002"
                                ' An empty type, "1" or "0" means Tasa and "3" means Exento; any
                                ' other value leaves TipoFactor unset.
                                If (String.IsNullOrEmpty(DetalleInfo.TipoIVATrasladado) OrElse String.Compare(DetalleInfo.TipoIVATrasladado, "1", True) = 0) OrElse String.Compare(DetalleInfo.TipoIVATrasladado, "0", True) = 0 Then
                                    TrasladoIva.TipoFactor = "Tasa"
                                ElseIf String.Compare(DetalleInfo.TipoIVATrasladado, "3", True) = 0 Then
                                    TrasladoIva.TipoFactor = "Exento"
                                End If
                                ' The rate comes from IvaPorciento only when the type is empty or
                                ' "1"; with type "0" or "3" it stays at the 0 assigned above.
                                If DetalleInfo.IvaPorciento > 0 AndAlso (String.IsNullOrEmpty(DetalleInfo.TipoIVATrasladado) OrElse String.Compare(DetalleInfo.TipoIVATrasladado, "1", True) = 0) Then
                                    TrasladoIva.TasaOCuota = DetalleInfo.IvaPorciento / 100
                                End If
                                ' A non-positive IVA amount leaves Importe at 0, so the line still
                                ' shows a Tasa node with zero tax.
                                If _VatOperationDTInfo.IvaImporte > 0 Then TrasladoIva.Importe = Math.Round(_VatOperationDTInfo.IvaImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)
                                'Sumarizar los Iva en el Comprobante
                                Comprobante.Impuestos.TotalImpuestosTraslados += TrasladoIva.Importe

                                ' IVA uses the same document-level summary rule as IEPS: one node
                                ' per code, the first line's factor and rate, and an Exento first
                                ' line not added.
                                If Comprobante.Impuestos.Traslados.Traslado.Where(Function(item) item.Impuesto = "002").Count > 0 Then
                                    Comprobante.Impuestos.Traslados.Traslado.Where(Function(item) item.Impuesto = "002").First.Importe += TrasladoIva.Importe
                                Else
                                    Dim _TrasladoIva As New Cfd33.Traslado
                                    _TrasladoIva.Impuesto = "002" 'IVA
                                    _TrasladoIva.TipoFactor = TrasladoIva.TipoFactor
                                    _TrasladoIva.TasaOCuota = TrasladoIva.TasaOCuota
                                    _TrasladoIva.Importe = TrasladoIva.Importe
                                    If String.Compare(_TrasladoIva.TipoFactor, "Exento", True) <> 0 Then _
                                        Comprobante.Impuestos.Traslados.Traslado.Add(_TrasladoIva)
                                End If

                                .Impuestos.Traslados.Traslado.Add(TrasladoIva)
                            End If
                        End If

                        ' ISR withholding is driven by the percentage. Its Base is the converted
                        ' DetalleInfo.Importe, not the recomputed concept Importe, and it is not
                        ' reduced by the discount.
                        If DetalleInfo.ISRRetPorcentaje > 0 Then
                            Dim _RetencionIsr As New Cfd33.Retencion
                            _RetencionIsr.Base = _VatOperationDTInfo.Importe
                            _RetencionIsr.Impuesto = "001"
                            _RetencionIsr.TipoFactor = "Tasa"
                            _RetencionIsr.TasaOCuota = DetalleInfo.ISRRetPorcentaje / 100
                            _RetencionIsr.Importe = Math.Round(_VatOperationDTInfo.ISRRetImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                            'Sumarizar los ISR en el Comprobante
                            Comprobante.Impuestos.TotalImpuestosRetenidos += _RetencionIsr.Importe
                            ' Withholding summaries follow the transfer rule, one node per code.
                            ' The node also copies Base and rate from the first line only, and
                            ' later lines add only to Importe.
                            If Comprobante.Impuestos.Retenciones.Retencion.Where(Function(item) item.Impuesto = "001").Count > 0 Then
                                Comprobante.Impuestos.Retenciones.Retencion.Where(Function(item) item.Impuesto = "001").First.Importe += _RetencionIsr.Importe
                            Else
                                Dim _RetencionIsrTotal As New Cfd33.Retencion
                                _RetencionIsrTotal.Base = _VatOperationDTInfo.Importe
                                _RetencionIsrTotal.Impuesto = "001" 'ISR
                                _RetencionIsrTotal.TipoFactor = "Tasa"
                                _RetencionIsrTotal.TasaOCuota = DetalleInfo.ISRRetPorcentaje / 100
                                _RetencionIsrTotal.Importe = _RetencionIsr.Importe
                                Comprobante.Impuestos.Retenciones.Retencion.Add(_RetencionIsrTotal)
                            End If

                            .Impuestos.Retenciones.Retencion.Add(_RetencionIsr)
                        End If

                        ' IVA withholding mirrors ISR withholding: it is keyed by percentage,
                        ' based on the converted stored Importe, and summarized under its code.
                        If DetalleInfo.IVARetPorcentaje > 0 Then
                            Dim _RetencionIva As New Cfd33.Retencion
                            _RetencionIva.Base = _VatOperationDTInfo.Importe
                            _RetencionIva.Impuesto = "002"
                            _RetencionIva.TipoFactor = "Tasa"
                            _RetencionIva.TasaOCuota = DetalleInfo.IVARetPorcentaje / 100
                            _RetencionIva.Importe = Math.Round(_VatOperationDTInfo.IVARetImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                            'Sumarizar los Iva en el Comprobante
                            Comprobante.Impuestos.TotalImpuestosRetenidos += _RetencionIva.Importe
                            If Comprobante.Impuestos.Retenciones.Retencion.Where(Function(item) item.Impuesto = "002").Count > 0 Then
                                Comprobante.Impuestos.Retenciones.Retencion.Where(Function(item) item.Impuesto = "002").First.Importe += _RetencionIva.Importe
                            Else
                                Dim _RetencionIvaTotal As New Cfd33.Retencion
                                _RetencionIvaTotal.Base = _VatOperationDTInfo.Importe
                                _RetencionIvaTotal.Impuesto = "002" 'IVA
                                _RetencionIvaTotal.TipoFactor = "Tasa"
                                _RetencionIvaTotal.TasaOCuota = DetalleInfo.IVARetPorcentaje / 100
                                _RetencionIvaTotal.Importe = _RetencionIva.Importe
                                Comprobante.Impuestos.Retenciones.Retencion.Add(_RetencionIvaTotal)
                            End If

                            .Impuestos.Retenciones.Retencion.Add(_RetencionIva)
                        End If

                        ' IEPS withholding is driven by the amount rather than the percentage. The
                        ' factor is Tasa when IepsRetPorcentaje is positive and otherwise Cuota,
                        ' and the rate is always the percentage over 100, which is 0 for Cuota.
                        If _VatOperationDTInfo.IepsRetImporte > 0 Then
                            Dim _RetencionIeps As New Cfd33.Retencion
                            _RetencionIeps.Base = _VatOperationDTInfo.Importe
                            _RetencionIeps.Impuesto = "003"
                            _RetencionIeps.TipoFactor = IIf(DetalleInfo.IepsRetPorcentaje > 0, "Tasa", "Cuota")
                            _RetencionIeps.TasaOCuota = DetalleInfo.IepsRetPorcentaje / 100
                            _RetencionIeps.Importe = Math.Round(_VatOperationDTInfo.IepsRetImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                            'Sumarizar los IEPS en el Comprobante
                            Comprobante.Impuestos.TotalImpuestosRetenidos += _RetencionIeps.Importe
                            If Comprobante.Impuestos.Retenciones.Retencion.Where(Function(item) item.Impuesto = "003").Count > 0 Then
                                Comprobante.Impuestos.Retenciones.Retencion.Where(Function(item) item.Impuesto = "003").First.Importe += _RetencionIeps.Importe
                            Else
                                Dim _RetencionIepsTotal As New Cfd33.Retencion
                                _RetencionIepsTotal.Base = _VatOperationDTInfo.Importe
                                _RetencionIepsTotal.Impuesto = "003" 'IEPS
                                _RetencionIepsTotal.TipoFactor = IIf(DetalleInfo.IepsRetPorcentaje > 0, "Tasa", "Cuota")
                                _RetencionIepsTotal.TasaOCuota = DetalleInfo.IepsRetPorcentaje / 100
                                _RetencionIepsTotal.Importe = _RetencionIeps.Importe
                                Comprobante.Impuestos.Retenciones.Retencion.Add(_RetencionIepsTotal)
                            End If

                            .Impuestos.Retenciones.Retencion.Add(_RetencionIeps)
                        End If


                        'Elegir agregar UN nodo de InformacionAduanera por cada concepto
                        'Sólo en el caso de existir pedimento
                        'Se podría tener mas de uno pero no es muy común
                        If Not String.IsNullOrEmpty(DetalleInfo.Pedimento.Trim) Then
                            ' The condition above trims Pedimento, so it must not be Nothing; the
                            ' values themselves are passed untrimmed. The same holds for
                            ' CuentaPredial below.
                            .InformacionAduanera = GetConceptoInformacionAduanera33(DetalleInfo.Pedimento, DetalleInfo.FhaPedimento, DetalleInfo.AduanaPedimento)
                        End If

                        'Elegir agregar UN nodo de CuentaPredial por cada concepto
                        'Sólo en el caso de existir en el detalle
                        '3.3: A partir de esta versión es opcional y sólo se debería indicar una cuenta predial maximo
                        If Not String.IsNullOrEmpty(DetalleInfo.CuentaPredial.Trim) Then
                            .CuentaPredial = New Cfd33.CuentaPredial
                            .CuentaPredial.Numero = DetalleInfo.CuentaPredial
                        End If

                        If DetalleInfo.IepsPorcentaje > 0 AndAlso _VatOperationDTInfo.IepsImporte > 0 Then
                            If VatxCatxTransfered.Contains(DetalleInfo.IepsPorcentaje) Then
                                Dim _BaseIeps As Decimal = VatxCatxTransfered.Item(DetalleInfo.IepsPorcentaje)
                                VatxCatxTransfered.Item(DetalleInfo.IepsPorcentaje) = _BaseIeps + _VatOperationDTInfo.IepsImporte
                            Else
                                VatxCatxTransfered.Add(DetalleInfo.IepsPorcentaje, _VatOperationDTInfo.IepsImporte)
                            End If
                        End If
                    End With
                    ' The concept is appended only after all its tax nodes and optional nodes are
                    ' attached.
                    .Conceptos.Concepto.Add(Concepto)
                Next

                ' TotalTraslado, TotalSanAmbiental, TotalRetenidos, TotalTrasladoLocal and
                ' TotalImpuestoLocal hold the local tax amounts. They stay outside the Impuestos
                ' totals and are added separately when the total is reconciled.
                Dim TotalTraslado As Double = 0
                ' The ISH local tax needs both a positive amount and a positive rate. It creates a
                ' fresh Complemento and assigns TotaldeTraslados, since it is the first local
                ' transfer added.
                If OperacionInfo.ISHImporte > 0 AndAlso OperacionInfo.ISHPorciento > 0 Then
                    .Complemento = New Cfd33.Complemento
                    .Complemento.ImpuestosLocales = New ImpuestosLocalesEntity
                    Dim TrasladoLocal = New TrasladoLocalEntity With {.ImpLocTrasladado = "ISH", .TasadeTraslado = OperacionInfo.ISHPorciento, .Importe = OperacionInfo.ISHImporte}

                    ' Each local tax amount is converted by Paridad for foreign currency and then
                    ' rounded ToEven to NoDecimalesCFD.
                    If String.Compare(OperacionInfo.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim, "MXN", True) <> 0 Then
                        TrasladoLocal.Importe = TrasladoLocal.Importe / OperacionInfo.Paridad
                    End If
                    TrasladoLocal.Importe = Math.Round(TrasladoLocal.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                    .Complemento.ImpuestosLocales.TrasladosLocales.Add(TrasladoLocal)
                    .Complemento.ImpuestosLocales.TotaldeTraslados = TrasladoLocal.Importe
                    TotalTraslado += TrasladoLocal.Importe
                End If

                Dim TotalSanAmbiental As Double = 0
                ' This block and the later local tax blocks reuse any complement created earlier
                ' and add to TotaldeTraslados instead of assigning it.
                If OperacionInfo.ImpSanAmbientalImporte > 0 AndAlso OperacionInfo.ImpSanAmbientalPorciento > 0 Then
                    If .Complemento Is Nothing Then .Complemento = New Cfd33.Complemento
                    If .Complemento.ImpuestosLocales Is Nothing Then .Complemento.ImpuestosLocales = New ImpuestosLocalesEntity
                    Dim TrasladoLocal = New TrasladoLocalEntity With {.ImpLocTrasladado = "SaneamientoAmbiental", .TasadeTraslado = OperacionInfo.ImpSanAmbientalPorciento, .Importe = OperacionInfo.ImpSanAmbientalImporte}

                    If String.Compare(OperacionInfo.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim, "MXN", True) <> 0 Then
                        TrasladoLocal.Importe = TrasladoLocal.Importe / OperacionInfo.Paridad
                    End If
                    TrasladoLocal.Importe = Math.Round(TrasladoLocal.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                    .Complemento.ImpuestosLocales.TrasladosLocales.Add(TrasladoLocal)
                    .Complemento.ImpuestosLocales.TotaldeTraslados += TrasladoLocal.Importe
                    TotalSanAmbiental += TrasladoLocal.Importe
                End If

                Dim TotalRetenidos As Double = 0
                ' The retained local tax needs only a positive amount, with its description and
                ' rate copied as given. Being the only retention, its amount is assigned to
                ' TotaldeRetenciones.
                If OperacionInfo.ImpLocRetenidoImporte > 0 Then
                    If .Complemento Is Nothing Then .Complemento = New Cfd33.Complemento
                    If .Complemento.ImpuestosLocales Is Nothing Then .Complemento.ImpuestosLocales = New ImpuestosLocalesEntity
                    Dim RetencionLocal = New RetencionLocalEntity With {.ImpLocRetenido = OperacionInfo.ImpLocRetenidoDescripcion, .TasadeRetencion = OperacionInfo.ImpLocRetenidoTasa, .Importe = OperacionInfo.ImpLocRetenidoImporte}

                    If String.Compare(OperacionInfo.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim, "MXN", True) <> 0 Then
                        RetencionLocal.Importe = RetencionLocal.Importe / OperacionInfo.Paridad
                    End If
                    RetencionLocal.Importe = Math.Round(RetencionLocal.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                    .Complemento.ImpuestosLocales.RetencionesLocales.Add(RetencionLocal)
                    .Complemento.ImpuestosLocales.TotaldeRetenciones = RetencionLocal.Importe
                    TotalRetenidos = RetencionLocal.Importe
                End If

                Dim TotalTrasladoLocal As Double = 0
                ' The additional local transfer needs both a positive amount and a description.
                If OperacionInfo.ImpLocTrasladoImporte > 0 AndAlso Not String.IsNullOrEmpty(OperacionInfo.ImpLocTrasladoDescripcion) Then
                    If .Complemento Is Nothing Then .Complemento = New Cfd33.Complemento
                    If .Complemento.ImpuestosLocales Is Nothing Then .Complemento.ImpuestosLocales = New ImpuestosLocalesEntity
                    Dim TrasladoLocal = New TrasladoLocalEntity With {.ImpLocTrasladado = OperacionInfo.ImpLocTrasladoDescripcion, .TasadeTraslado = OperacionInfo.ImpLocTrasladoTasa, .Importe = OperacionInfo.ImpLocTrasladoImporte}

                    If String.Compare(OperacionInfo.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim, "MXN", True) <> 0 Then
                        TrasladoLocal.Importe = TrasladoLocal.Importe / OperacionInfo.Paridad
                    End If

                    TrasladoLocal.Importe = Math.Round(TrasladoLocal.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                    .Complemento.ImpuestosLocales.TrasladosLocales.Add(TrasladoLocal)
                    .Complemento.ImpuestosLocales.TotaldeTraslados += TrasladoLocal.Importe
                    TotalTrasladoLocal = TrasladoLocal.Importe
                End If

                Dim TotalImpuestoLocal As Double = 0
                ' ImpuestosLocales holds entries of the form name&rate&amount separated by ";", so
                ' "A&2&50;B&3&90" yields two local transfers. A segment with fewer than three
                ' parts, including the empty one left by a trailing ";", or a non-numeric rate or
                ' amount throws and aborts the conversion. Entries with an empty name or a
                ' non-positive rate or amount are skipped.
                If Not String.IsNullOrEmpty(OperacionInfo.ImpuestosLocales) Then
                    Dim impuestosLocalesArray = OperacionInfo.ImpuestosLocales.Split(";"c)
                    If impuestosLocalesArray IsNot Nothing Then
                        For Each strImpuesto As String In impuestosLocalesArray
                            Dim impuestosArray = strImpuesto.Split("&"c)
                            Dim impuesto = impuestosArray(0)
                            Dim tasa = impuestosArray(1)
                            Dim importe = impuestosArray(2)
                            If Not String.IsNullOrEmpty(impuesto) AndAlso Convert.ToDouble(tasa) > 0 AndAlso Convert.ToDouble(importe) > 0 Then
                                If .Complemento Is Nothing Then .Complemento = New Cfd33.Complemento
                                If .Complemento.ImpuestosLocales Is Nothing Then .Complemento.ImpuestosLocales = New ImpuestosLocalesEntity
                                Dim trasladoLocal = New TrasladoLocalEntity With {.ImpLocTrasladado = impuesto, .TasadeTraslado = Convert.ToDouble(tasa), .Importe = Convert.ToDouble(importe)}

                                If String.Compare(OperacionInfo.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim, "MXN", True) <> 0 Then
                                    trasladoLocal.Importe = trasladoLocal.Importe / OperacionInfo.Paridad
                                End If

                                trasladoLocal.Importe = Math.Round(trasladoLocal.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                                .Complemento.ImpuestosLocales.TrasladosLocales.Add(trasladoLocal)
                                .Complemento.ImpuestosLocales.TotaldeTraslados += trasladoLocal.Importe
                                TotalImpuestoLocal += trasladoLocal.Importe
                            End If
                        Next
                    End If
                End If

                'Complemento Detallista
                .ComplementoDetallista = GetComplementoDetallista33(OperacionInfo, AddendaInfo)

                ' Each complement is looked up by operation Id (and BookId where passed); a
                ' non-null result is attached, creating the Complemento container if no local tax
                ' created it.
                Dim ServiciosParciales = GetComplementoServiciosParciales(OperacionInfo.Id, OperacionInfo.BookId)
                If ServiciosParciales IsNot Nothing Then
                    If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New Cfd33.Complemento
                    .Complemento.ServiciosParciales = ServiciosParciales
                End If

                Dim ComercioExterior = GetComplementoComercioExterior(OperacionInfo.Id, OperacionInfo.BookId)
                If ComercioExterior IsNot Nothing Then
                    If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New Cfd33.Complemento
                    .Complemento.ComercioExterior = ComercioExterior
                End If

                Dim complementoINE = GetComplementoINE(OperacionInfo.Id, OperacionInfo.BookId)
                If complementoINE IsNot Nothing Then
                    If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New Cfd33.Complemento
                    .Complemento.INEConstruccion = complementoINE
                End If

                Dim complementoNotarios = GetComplementoNotarios(OperacionInfo.Id)
                If complementoNotarios IsNot Nothing Then
                    If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New Cfd33.Complemento
                    .Complemento.NotariosPublicos = complementoNotarios
                End If

                ' The used-vehicle complement is only looked up for operations with a positive Id.
                ' It uses a new DAO sharing this object's ConnectionString, and each field is
                ' copied into the library's entity.
                If OperacionInfo.Id > 0 Then 'Complemento de vehículos usados
                    Dim vehiculosUsadosDAO As New CLS_VehiculosUsadosDAO With {.ConnectionString = Me.ConnectionString}
                    Dim complemento = vehiculosUsadosDAO.GetComplementoByOperationId(OperacionInfo.BookId, OperacionInfo.Id)
                    If complemento IsNot Nothing Then
                        If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New Cfd33.Complemento
                        Comprobante.Complemento.VehiculoUsado = New CFDLib.Entities.Complementos.VehiculoUsadoEntity
                        Comprobante.Complemento.VehiculoUsado.Version = complemento.Version
                        Comprobante.Complemento.VehiculoUsado.MontoAdquisicion = complemento.MontoAdquisicion
                        Comprobante.Complemento.VehiculoUsado.MontoEnajenacion = complemento.MontoEnajenacion
                        Comprobante.Complemento.VehiculoUsado.ClaveVehicular = complemento.ClaveVehicular
                        Comprobante.Complemento.VehiculoUsado.Marca = complemento.Marca
                        Comprobante.Complemento.VehiculoUsado.Tipo = complemento.Tipo
                        Comprobante.Complemento.VehiculoUsado.Modelo = complemento.Modelo
                        Comprobante.Complemento.VehiculoUsado.NumeroMotor = complemento.NumeroMotor
                        Comprobante.Complemento.VehiculoUsado.NumeroSerie = complemento.NumeroSerie
                        Comprobante.Complemento.VehiculoUsado.NIV = complemento.NIV
                        Comprobante.Complemento.VehiculoUsado.Valor = complemento.Valor
                        Comprobante.Complemento.VehiculoUsado.AduanaNumero = complemento.AduanaNumero
                        Comprobante.Complemento.VehiculoUsado.AduanaFecha = complemento.AduanaFecha
                        Comprobante.Complemento.VehiculoUsado.Aduana = complemento.Aduana
                    End If
                End If

                ' The header now holds the sums of the rounded, converted line values. Descuento
                ' is assigned even when it is 0.
                .SubTotal = Subtotal
                .Descuento = TotalDescuento

                'El Descuento se verifica de acuerdo al tipo de cambio o lo librero de errores con decimales si redondea a la mala;
                If String.Compare(OperacionInfo.Moneda.Trim, "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim, "MXN", True) <> 0 Then
                    ' Total is converted here because it was copied unconverted from TotalImporte
                    ' when the header was filled.
                    .Total = .Total / OperacionInfo.Paridad
                End If

                ' The gap is the stored total minus the total rebuilt from its parts (subtotal,
                ' discount, federal transfers and withholdings, and every local amount), both
                ' rounded to two decimals. A stored 1160.02 against a rebuilt 1160.00 gives
                ' difTotal 0.02 and an increment of +0.01.
                Dim _Total As Double = Convert.ToDouble(Math.Round(.Total, 2, MidpointRounding.ToEven))
                Dim _RealTotal As Double = Math.Round(.SubTotal - .Descuento + .Impuestos.TotalImpuestosTraslados - .Impuestos.TotalImpuestosRetenidos + TotalTraslado - TotalRetenidos + TotalTrasladoLocal + TotalSanAmbiental + TotalImpuestoLocal, 2, MidpointRounding.ToEven)
                Dim difTotal As Double = Math.Round(_Total - _RealTotal, 2, MidpointRounding.ToEven)

                ' The increment takes the sign of the gap. A zero gap gives -0.01 with an end of
                ' 0.01, so the loop below runs no passes.
                Dim _Increment As Double = 0.01
                If difTotal > 0 Then _Increment = 0.01 Else _Increment = -0.01
                Dim i As Integer = 0
                Try
                    ' Each pass works on concept i and then moves to the next. Within a concept,
                    ' each IVA node whose adjusted amount stays within the range allowed by its
                    ' base gets one increment. Every non-IVA node, or IVA node out of range, steps
                    ' j back one increment, so such a concept adds nothing toward the gap. When i
                    ' passes the last concept, indexing throws and the Catch ends the loop.
                    For j As Double = 0 To difTotal - _Increment Step _Increment
                        If .Conceptos.Concepto(i).Impuestos.Traslados.Traslado.Count > 0 Then
                            For Each _trasladoIva In .Conceptos.Concepto(i).Impuestos.Traslados.Traslado
                                If _trasladoIva.Impuesto = "002" Then

                                    Dim _baseImp As Double = _trasladoIva.Base
                                    Dim _importeIva As Double = Math.Round(_trasladoIva.Importe + _Increment, 2, MidpointRounding.ToEven)

                                    ' rango minimo y maximo de un numero redondeado,
                                    Dim _divisor = (Math.Pow(10, gGeneralConfig.NoDecimalesCFD * -1) / 2)
                                    ' With NoDecimalesCFD 2 the divisor is 0.005. A base of 1000
                                    ' at 0.16 gives a minimum of 999.995 × 0.16 = 159.9992 and a
                                    ' maximum just under 1000.005 × 0.16 = 160.0008, which bounds
                                    ' the tax any base that rounds to 1000 could justify.
                                    Dim _max = _divisor - 0.000000000001
                                    Dim minImporte As Double = (_baseImp - _divisor) * _trasladoIva.TasaOCuota
                                    Dim maxImporte As Double = (_baseImp + _max) * _trasladoIva.TasaOCuota

                                    ' Both branches truncate the minimum to two decimals, so
                                    ' 159.9992 becomes 159.99. The maximum is rounded up through
                                    ' CLS_Numeric.RoundToUp.
                                    minImporte = IIf(m_ErrorLimites, Math.Truncate(minImporte * 100) / 100, Math.Truncate(minImporte * 10 * 10) / 100)
                                    maxImporte = CLS_Numeric.RoundToUp(maxImporte, 6, gGeneralConfig.NoDecimalesCFD, MidpointRounding.AwayFromZero)

                                    If _importeIva >= minImporte And _importeIva <= maxImporte Then

                                        ' An accepted cent is applied to the line node, to
                                        ' TotalImpuestosTraslados, and to every document-level IVA
                                        ' node with factor Tasa and a positive rate, so the line
                                        ' and document figures move together.
                                        _trasladoIva.Importe = _importeIva
                                        Comprobante.Impuestos.TotalImpuestosTraslados += _Increment

                                        For Each _trasladoIvaTotal In Comprobante.Impuestos.Traslados.Traslado
                                            If _trasladoIvaTotal.Impuesto = "002" AndAlso _trasladoIvaTotal.TipoFactor = "Tasa" AndAlso _trasladoIvaTotal.TasaOCuota > 0 Then _
                                            _trasladoIvaTotal.Importe += _Increment
                                        Next
                                    Else
                                        j -= _Increment
                                    End If
                                Else
                                    j -= _Increment
                                End If
                            Next
                        End If

                        i += 1
                    Next

                    ' When the loop finishes without an exception, Total is set to the exact sum
                    ' of its parts.
                    .Total = (.SubTotal - .Descuento + .Impuestos.TotalImpuestosTraslados - .Impuestos.TotalImpuestosRetenidos + TotalTraslado - TotalRetenidos + TotalTrasladoLocal + TotalSanAmbiental + TotalImpuestoLocal)
                Catch ex As Exception
                    ' terminar el ciclo
                Finally
                    ' The Finally block runs on both paths. If a gap still remains, for example
                    ' because the loop ran out of concepts, Total is replaced by the rebuilt sum,
                    ' so the written total matches its parts to the cent.
                    _Total = Convert.ToDouble(Math.Round(.Total, 2, MidpointRounding.ToEven))
                    _RealTotal = Math.Round(.SubTotal - .Descuento + .Impuestos.TotalImpuestosTraslados - .Impuestos.TotalImpuestosRetenidos + TotalTraslado - TotalRetenidos + TotalTrasladoLocal + TotalSanAmbiental + TotalImpuestoLocal, 2, MidpointRounding.ToEven)
                    difTotal = Math.Round(_Total - _RealTotal, 2, MidpointRounding.ToEven)
                    If difTotal <> 0 Then .Total = (.SubTotal - .Descuento + .Impuestos.TotalImpuestosTraslados - .Impuestos.TotalImpuestosRetenidos + TotalTraslado - TotalRetenidos + TotalTrasladoLocal + TotalSanAmbiental + TotalImpuestoLocal)
                End Try
            End With

            ' Transfer vouchers get SubTotal, Descuento and Total forced to 0 after all
            ' calculations; the concepts and tax nodes are left as built.
            If Comprobante.TipoDeComprobante = "T" Then
                Comprobante.SubTotal = 0
                Comprobante.Descuento = 0
                Comprobante.Total = 0
            End If

            Return Comprobante

        Catch ex As Exception
            ' Any failure, including the checks at the top, is written to the console and rethrown
            ' as a new Exception carrying only the prefixed message.
            Dim ErrMessage As String = String.Format("CLS_OperacionBAL.Convert2Comprobante33: {0}", ex.Message)
            Console.WriteLine(ErrMessage)
            Throw New Exception(ErrMessage)
        End Try
    End Function
End Class
