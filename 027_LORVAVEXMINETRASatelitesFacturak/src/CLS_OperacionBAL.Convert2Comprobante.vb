' Turns one operation record, the issuing company and optional addenda data into a CFDLib
' ComprobanteEntity. It fills the header, the concept lines, the issuer and receiver addresses,
' transferred and withheld taxes, local taxes and every complement the other class members return
' for the operation. Amounts are moved from pesos to the operation's currency by dividing by its
' Paridad whenever Moneda is neither MXN nor PESOS. The concept loop also builds a per-rate IEPS
' table, which the tax section reads afterwards. Any failure, including the method's own
' validation, reaches the caller as a new Exception whose message starts with a fixed prefix.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports CFDLib.Entities.Cfd33
Imports LORVAVEX.LorvavexOCR
Imports iptc.Tools
Imports ProcesarComprobante

Partial Public Class CLS_OperacionBAL

    ''' <summary>
    ''' Reads the operation, its detail lines and its complements and returns the finished entity.
    ''' EmisorInfo and its DomicilioFical are read without a Nothing check. AddendaInfo is only
    ''' handed on to InformeComplementoDetallistaAddenda.
    ''' </summary>
    Public Function Convert2Comprobante(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EmisorInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo, AddendaInfo As CLS_AddendaInfo) As CFDLib.Entities.ComprobanteEntity
        Dim result As CFDLib.Entities.ComprobanteEntity = Nothing

        Try
            If OperacionInfo Is Nothing Then
                Throw New Exception("El objeto Operacion no puede ser Nothing.")
            End If

            ' An operation with no detail list, or an empty one, is refused before anything is
            ' built.
            If OperacionInfo.Detalle Is Nothing OrElse OperacionInfo.Detalle.Count <= 0 Then
                Throw New Exception("No tiene detalle.")
            End If
            ' Keyed by IEPS rate, each entry holds the summed IEPS amount of the included lines at
            ' that rate. It is filled in the concept loop and turned into IEPS transfers in the
            ' tax section.
            Dim htIEPS = New Hashtable()
            Dim detalleCFD As CLS_OperacionDetalleInfo
            Dim comprobante As New CFDLib.Entities.ComprobanteEntity()
            ' Second reference to the same object, not a copy. It is what the method returns.
            Dim comprobante33 As CFDLib.Entities.ComprobanteEntity = comprobante

            ' Maps the operation's version code to a version string. Codes 4, "3.3" and an empty
            ' string all give "3.3". Any other value leaves Version as the new entity set it.
            Select Case OperacionInfo.Version
                Case 0
                    comprobante.Version = "1.0"
                Case 1 'CFD 2.2
                    comprobante.Version = "2.2"
                Case 2 'CFDI 3.2
                    comprobante.Version = "3.2"

                Case String.Empty, "3.3" 'CFDI 3.3
                    comprobante.Version = "3.3"
                Case 4
                    comprobante.Version = "3.3"
            End Select

            Dim SucursalDao As BusinessLayer.CLS_SucursalBAL = New BusinessLayer.CLS_SucursalBAL
            ' Keeps the branches whose Id matches the operation's branch. The code after this uses
            ' only the first match. If none matches, Sucursales(0) throws, and the catch block
            ' rewraps the error.
            Dim Sucursales = SucursalDao.GetSucursales().Where(Function(s) s.Id = OperacionInfo.Sucursal.Id).ToList()

            ' Takes the calendar date of InvoiceDate and the current local time of day. For
            ' example, an InvoiceDate of the 5th read at 14:30:10 gives the 5th at 14:30:10.
            Dim fechaPrevalidadCompribante As New Date(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)
            If Not String.IsNullOrWhiteSpace(Sucursales(0).ZonaHoraria) Then
                ' Only runs when the branch has a time zone id. The value is moved from the
                ' machine's local zone to that zone.
                fechaPrevalidadCompribante = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(fechaPrevalidadCompribante, Sucursales(0).ZonaHoraria)
            End If
            ' Rebuilds the value from its parts, so milliseconds are dropped and the result
            ' carries no DateTimeKind.
            comprobante.Fecha = New DateTime(fechaPrevalidadCompribante.Year, fechaPrevalidadCompribante.Month, fechaPrevalidadCompribante.Day, fechaPrevalidadCompribante.Hour, fechaPrevalidadCompribante.Minute, fechaPrevalidadCompribante.Second)

            ' An invoice date that is not in the future and at most 72 hours old replaces the
            ' built date. It is converted to the branch zone when one is set. Otherwise the
            ' date-plus-current-time value from above stays.
            If OperacionInfo.FechaFactura <= Now AndAlso OperacionInfo.FechaFactura >= Now.AddHours(-72) Then
                comprobante.Fecha = If(Not String.IsNullOrWhiteSpace(Sucursales(0).ZonaHoraria), TimeZoneInfo.ConvertTimeBySystemTimeZoneId(OperacionInfo.FechaFactura, Sucursales(0).ZonaHoraria), OperacionInfo.FechaFactura)
            End If
            comprobante.CondicionesDePago = OperacionInfo.CondicionesPago
            ' Descuento, SubTotal and Total are copied unconverted here. They are divided by
            ' Paridad only at the end, together with the other header amounts.
            comprobante.Descuento = Convert.ToDouble(OperacionInfo.DescuentoImporte)
            comprobante.FormaDePago = OperacionInfo.FormaPago
            comprobante.MetodoDePago = OperacionInfo.MetodoPago.Trim()

            comprobante.MotivoDescuento = OperacionInfo.MotivoDescuento
            comprobante.SubTotal = Convert.ToDouble(OperacionInfo.Subtotal)
            comprobante.Total = Convert.ToDouble(OperacionInfo.TotalImporte)
            comprobante.FechaFolioFiscalOrig = OperacionInfo.FechaFolioFiscalOriginal
            comprobante.FolioFiscalOrig = OperacionInfo.FolioFiscalOriginal
            comprobante.MontoFolioFiscalOrig = Convert.ToDouble(OperacionInfo.MontoFolioFiscalOriginal)

            ' The account number is only set when it is non-empty and not the literal "NA". In
            ' every other case the entity keeps its default.
            If (Not String.IsNullOrEmpty(OperacionInfo.NumCtaPago) AndAlso OperacionInfo.NumCtaPago <> "NA") Then
                comprobante.NumCtaPago = OperacionInfo.NumCtaPago
            End If
            comprobante.SerieFolioFiscalOrig = OperacionInfo.SerieFolioFiscalOriginal

            Dim ServiciosParciales As List(Of CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity)
            Dim ComercioExterior As List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity)
            Dim INE As List(Of CFDLib.Entities.INEConstruccion.CLS_INEEntity)
            Dim Notarios As CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity
            Dim VentaVehiculos As CFDLib.Entities.Complementos.VentaVehiculosEntity
            Dim LeyendasFiscales As CFDLib.Entities.Complementos.CLS_LeyendasFiscales
            Dim PorCuentadeTerceros As CFDLib.Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros

            ' Only Ingreso, Egreso and Traslado are mapped. Any other TipoCfd leaves
            ' TipoDeComprobante at its default.
            Select Case OperacionInfo.TipoComprobante.TipoCfd
                Case TypeCFD.Ingreso
                    comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.Ingreso
                Case TypeCFD.Egreso
                    comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.Egreso
                Case TypeCFD.Traslado
                    comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.traslado
            End Select

            comprobante.Conceptos = New List(Of CFDLib.Entities.ConceptoEntity)

            For Each detalleCFD In OperacionInfo.Detalle
                ' Lines marked ExcluirDelCFD produce no concept. They also add nothing to the IEPS
                ' table and do not trigger a third-party lookup.
                If Not detalleCFD.ExcluirDelCFD Then
                    Dim conceptoCFD = New CFDLib.Entities.ConceptoEntity()
                    With conceptoCFD
                        .Cantidad = Convert.ToDouble(detalleCFD.Cantidad)
                        .Descripcion = detalleCFD.Descripcion
                        .ValorUnitario = Convert.ToDouble(detalleCFD.ValorUnitario)
                        .Importe = Convert.ToDouble(detalleCFD.Importe)
                        .Unidad = detalleCFD.Unidades
                        .NoIdentificacion = detalleCFD.Identificacion
                        ' A non-blank Codigo overrides the Identificacion value set just before
                        ' it.
                        If detalleCFD.Codigo.Trim() <> String.Empty Then
                            .NoIdentificacion = detalleCFD.Codigo
                        End If

                        ' Foreign-currency check, repeated through the method. It trims Moneda and
                        ' compares it without case to MXN and PESOS. For example, with Paridad 20,
                        ' a unit value of 2000 and an amount of 4000 become 100 and 200.
                        If Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
                           String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0) Then
                            .ValorUnitario /= Convert.ToDouble(OperacionInfo.Paridad)
                            .Importe /= Convert.ToDouble(OperacionInfo.Paridad)
                        End If
                        ' Customs information is attached only when the line has a non-blank
                        ' pedimento number. It is built from the customs office, date and number.
                        If Not String.IsNullOrEmpty(detalleCFD.Pedimento.Trim()) Then
                            .InformacionAduanera = Me.InformacionAduanera(detalleCFD.AduanaPedimento, detalleCFD.FhaPedimento, detalleCFD.Pedimento)
                        End If

                        If Not String.IsNullOrEmpty(detalleCFD.CuentaPredial.Trim()) Then
                            ' A "|"-separated list becomes one CuentaPredialEntity per segment, in
                            ' order. For example, "12A|12B" gives two entries.
                            Dim cp = Split(detalleCFD.CuentaPredial, "|")
                            conceptoCFD.CuentaPredial = New List(Of CFDLib.Entities.CuentaPredialEntity)
                            For i As Integer = 0 To cp.Length - 1
                                conceptoCFD.CuentaPredial.Add(New CFDLib.Entities.CuentaPredialEntity With {
                                      .CuentaPredial = cp(i)
                                })
                            Next
                        End If
                        ' Both the rate and the amount must be positive for a line to count toward
                        ' IEPS.
                        If detalleCFD.IepsPorcentaje > 0 AndAlso detalleCFD.IepsImporte > 0 Then
                            ' A rate already in the table gets the line's amount added. For
                            ' example, two lines at rate 8 with 10 and 5 leave 15 under key 8.
                            If htIEPS.Contains(detalleCFD.IepsPorcentaje) = True Then
                                Dim IEPSacumulado As Decimal
                                IEPSacumulado = htIEPS(detalleCFD.IepsPorcentaje)
                                htIEPS(detalleCFD.IepsPorcentaje) = IEPSacumulado + detalleCFD.IepsImporte
                            Else
                                htIEPS.Add(detalleCFD.IepsPorcentaje, detalleCFD.IepsImporte)
                            End If
                        End If

                        ' The third-party complement is looked up per detail line. Unlike most
                        ' complement lookups in this method, it takes BookId before the operation
                        ' Id.
                        PorCuentadeTerceros = GetComplementoPagoTercero(OperacionInfo.BookId, OperacionInfo.Id, detalleCFD.Id)
                        If PorCuentadeTerceros IsNot Nothing Then
                            ' ComplementoConcepto is created only when needed, so an existing
                            ' instance is reused.
                            If .ComplementoConcepto Is Nothing Then
                                .ComplementoConcepto = New CFDLib.Entities.Cfd33.ComplementoConcepto
                            End If
                            .ComplementoConcepto.PorCuentadeTerceros = PorCuentadeTerceros
                        End If
                    End With

                    ' Only included lines reach Conceptos, so Conceptos can end up empty even
                    ' though Detalle was not.
                    comprobante.Conceptos.Add(conceptoCFD)
                End If
            Next

            ' Ahora el Emisor
            comprobante.Emisor = New CFDLib.Entities.EmisorEntity()
            comprobante.Emisor.RFC = EmisorInfo.Rfc
            ' The tax regime comes from the global configuration, not from EmisorInfo, and is
            ' trimmed.
            comprobante.Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim()

            comprobante.Emisor.Nombre = EmisorInfo.RazonSocial

            comprobante.Emisor.DomicilioFiscal = New CFDLib.Entities.UbicacionEntity()
            comprobante.Emisor.DomicilioFiscal.Calle = EmisorInfo.DomicilioFical.Calle
            comprobante.Emisor.DomicilioFiscal.NoExterior = EmisorInfo.DomicilioFical.noExterior
            comprobante.Emisor.DomicilioFiscal.NoInterior = EmisorInfo.DomicilioFical.noInterior
            comprobante.Emisor.DomicilioFiscal.Colonia = EmisorInfo.DomicilioFical.Colonia
            comprobante.Emisor.DomicilioFiscal.Localidad = EmisorInfo.DomicilioFical.Localidad
            comprobante.Emisor.DomicilioFiscal.Referencia = EmisorInfo.DomicilioFical.Referencia
            comprobante.Emisor.DomicilioFiscal.Municipio = EmisorInfo.DomicilioFical.Municipio
            comprobante.Emisor.DomicilioFiscal.Estado = EmisorInfo.DomicilioFical.Estado
            comprobante.Emisor.DomicilioFiscal.Pais = EmisorInfo.DomicilioFical.Pais
            comprobante.Emisor.DomicilioFiscal.CodigoPostal = EmisorInfo.DomicilioFical.CodigoPostal

            ' The issue location comes from the operation, while the fiscal address comes from the
            ' company record.
            comprobante.Emisor.ExpedidoEn = New CFDLib.Entities.UbicacionEntity()
            comprobante.Emisor.ExpedidoEn.Calle = OperacionInfo.ExpedidoEn.Calle
            comprobante.Emisor.ExpedidoEn.NoExterior = OperacionInfo.ExpedidoEn.NoExterior
            comprobante.Emisor.ExpedidoEn.NoInterior = OperacionInfo.ExpedidoEn.NoInterior
            comprobante.Emisor.ExpedidoEn.Colonia = OperacionInfo.ExpedidoEn.Colonia
            comprobante.Emisor.ExpedidoEn.Localidad = OperacionInfo.ExpedidoEn.Localidad
            comprobante.Emisor.ExpedidoEn.Referencia = OperacionInfo.ExpedidoEn.Referencia
            comprobante.Emisor.ExpedidoEn.Municipio = OperacionInfo.ExpedidoEn.Municipio
            comprobante.Emisor.ExpedidoEn.Estado = OperacionInfo.ExpedidoEn.Estado
            comprobante.Emisor.ExpedidoEn.Pais = OperacionInfo.ExpedidoEn.Pais
            comprobante.Emisor.ExpedidoEn.CodigoPostal = OperacionInfo.ExpedidoEn.CodigoPostal
            comprobante.Emisor.ExpedidoEn.LugarExpedicion = OperacionInfo.ExpedidoEn.LugarExpedicion
            ' LugarExpedicion is written both on ExpedidoEn and on the comprobante header.
            comprobante.LugarExpedicion = OperacionInfo.ExpedidoEn.LugarExpedicion

            'Aqui el receptor
            comprobante.Receptor = New CFDLib.Entities.ReceptorEntity()
            comprobante.Receptor.RFC = OperacionInfo.Receptor.Rfc
            comprobante.Receptor.Nombre = OperacionInfo.Receptor.RazonSocial
            comprobante.Receptor.Email = OperacionInfo.Receptor.Email

            ' The receiver's DomicilioFical is copied field by field into a new UbicacionEntity,
            ' so the entity does not share the source object.
            comprobante.Receptor.Domicilio = New CFDLib.Entities.UbicacionEntity()
            comprobante.Receptor.Domicilio.Calle = OperacionInfo.Receptor.DomicilioFical.Calle
            comprobante.Receptor.Domicilio.NoExterior = OperacionInfo.Receptor.DomicilioFical.noExterior
            comprobante.Receptor.Domicilio.NoInterior = OperacionInfo.Receptor.DomicilioFical.noInterior
            comprobante.Receptor.Domicilio.Colonia = OperacionInfo.Receptor.DomicilioFical.Colonia
            comprobante.Receptor.Domicilio.Localidad = OperacionInfo.Receptor.DomicilioFical.Localidad
            comprobante.Receptor.Domicilio.Referencia = OperacionInfo.Receptor.DomicilioFical.Referencia
            comprobante.Receptor.Domicilio.Municipio = OperacionInfo.Receptor.DomicilioFical.Municipio
            comprobante.Receptor.Domicilio.Estado = OperacionInfo.Receptor.DomicilioFical.Estado
            comprobante.Receptor.Domicilio.Pais = OperacionInfo.Receptor.DomicilioFical.Pais
            comprobante.Receptor.Domicilio.CodigoPostal = OperacionInfo.Receptor.DomicilioFical.CodigoPostal


            comprobante.Impuestos = New CFDLib.Entities.ImpuestosEntity()
            ' Transfer list order is the IVA entry first, then the IEPS entries.
            comprobante.Impuestos.Traslados = New List(Of CFDLib.Entities.TrasladoEntity)

            ' One IVA transfer is always added, even when TotalIva is zero. Only Tasa and Importe
            ' are set on it, so Impuesto keeps the entity's default.
            Dim trasladoIva = New CFDLib.Entities.TrasladoEntity() With {
                .Tasa = Convert.ToDouble(OperacionInfo.TasaIva)
                }
            If Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
               String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0) Then
                ' For foreign currency, TotalIva is divided by Paridad before the conversion to
                ' Double. For example, 3200 at Paridad 20 gives 160.
                trasladoIva.Importe = Convert.ToDouble(OperacionInfo.TotalIva / OperacionInfo.Paridad)
            Else
                trasladoIva.Importe = Convert.ToDouble(OperacionInfo.TotalIva)
            End If

            comprobante.Impuestos.Traslados.Add(trasladoIva)

            ' The table always exists at this point, so only its Count decides this branch. When
            ' any included line carried IEPS, the header's IepsImporte and IepsPorciento are not
            ' used.
            If Not htIEPS Is Nothing AndAlso htIEPS.Count > 0 Then
                For Each porcentajeIeps In htIEPS.Keys
                    Dim trasladoIeps = New CFDLib.Entities.TrasladoEntity()
                    trasladoIeps.Impuesto = CFDLib.Enumerations.enumImpuestoTraslado.IEPS
                    ' The rate written is the table key, that is, the line's IepsPorcentaje
                    ' exactly as stored.
                    trasladoIeps.Tasa = porcentajeIeps
                    ' The summed amount for this rate, divided by Paridad for foreign currency.
                    ' For example, 15 at Paridad 20 gives 0.75.
                    trasladoIeps.Importe = IIf(Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
                                                    String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0), htIEPS(porcentajeIeps) / OperacionInfo.Paridad, htIEPS(porcentajeIeps))
                    comprobante.Impuestos.Traslados.Add(trasladoIeps)
                Next

            ElseIf OperacionInfo.IepsImporte > 0 Then
                Dim ieps = New CFDLib.Entities.TrasladoEntity()
                ieps.Impuesto = CFDLib.Enumerations.enumImpuestoTraslado.IEPS
                ieps.Tasa = Convert.ToDouble(OperacionInfo.IepsPorciento)
                ieps.Importe = IIf(Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
                                        String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0), OperacionInfo.IepsImporte / OperacionInfo.Paridad, OperacionInfo.IepsImporte)
                comprobante.Impuestos.Traslados.Add(ieps)
            End If

            ' The withholding list is always created, even when it stays empty.
            comprobante.Impuestos.Retenciones = New List(Of CFDLib.Entities.RetencionEntity)
            ' A withholding is added only for a positive amount, converted the same way as the
            ' other amounts. ISR goes first, then IVA.
            If OperacionInfo.IsrRetenido > 0 Then
                Dim retencionIsr = New CFDLib.Entities.RetencionEntity() With {
                    .Impuesto = CFDLib.Enumerations.enumImpuestoRetencion.ISR,
                    .Importe = Convert.ToDouble(OperacionInfo.IsrRetenido)
                    }
                If Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
                   String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0) Then
                    retencionIsr.Importe /= Convert.ToDouble(OperacionInfo.Paridad)
                End If
                comprobante.Impuestos.Retenciones.Add(retencionIsr)
            End If

            If OperacionInfo.IvaRetenido > 0 Then
                Dim retencionIva = New CFDLib.Entities.RetencionEntity() With {
                    .Impuesto = CFDLib.Enumerations.enumImpuestoRetencion.IVA,
                    .Importe = Convert.ToDouble(OperacionInfo.IvaRetenido)
                    }

                If Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
                   String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0) Then
                    retencionIva.Importe /= Convert.ToDouble(OperacionInfo.Paridad)
                End If
                comprobante.Impuestos.Retenciones.Add(retencionIva)
            End If

            'ahora si los impuestos locales
            If OperacionInfo.ISHImporte > 0 AndAlso OperacionInfo.ISHPorciento > 0 Then
                comprobante.Complemento = New CFDLib.Entities.ComplementoEntity()
                comprobante.Complemento.ImpuestosLocales = New CFDLib.Entities.ImpuestosLocalesEntity
                ' The tax type is set to IMPLOCTRASLADADO.ISH. The next transfer block uses the
                ' operation's own description instead.
                Dim tLocal As New CFDLib.Entities.TrasladoLocalEntity With {
                    .ImpLocTrasladado = IMPLOCTRASLADADO.ISH,
                    .TasadeTraslado = Convert.ToDouble(OperacionInfo.ISHPorciento),
                    .Importe = Convert.ToDouble(OperacionInfo.ISHImporte)
                }
                If Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
                   String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0) Then
                    tLocal.Importe = tLocal.Importe / Convert.ToDouble(OperacionInfo.Paridad)
                End If
                comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Add(tLocal)
            End If

            ' The local withholding needs a positive amount and a positive rate. Its name comes
            ' from ImpLocRetenidoDescripcion.
            If OperacionInfo.ImpLocRetenidoImporte > 0 AndAlso OperacionInfo.ImpLocRetenidoTasa > 0 Then
                If comprobante.Complemento Is Nothing Then comprobante.Complemento = New CFDLib.Entities.ComplementoEntity
                If comprobante.Complemento.ImpuestosLocales Is Nothing Then comprobante.Complemento.ImpuestosLocales = New CFDLib.Entities.ImpuestosLocalesEntity
                Dim tLocal As New CFDLib.Entities.RetencionLocalEntity With {
                    .ImpLocRetenido = OperacionInfo.ImpLocRetenidoDescripcion,
                    .TasadeRetencion = Convert.ToDouble(OperacionInfo.ImpLocRetenidoTasa),
                    .Importe = Convert.ToDouble(OperacionInfo.ImpLocRetenidoImporte)
                }
                If Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
                   String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0) Then
                    tLocal.Importe = tLocal.Importe / Convert.ToDouble(OperacionInfo.Paridad)
                End If
                comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Add(tLocal)
            End If

            ' This local transfer is keyed on a non-empty description rather than on a positive
            ' rate, so a rate of zero is accepted here.
            If OperacionInfo.ImpLocTrasladoImporte > 0 AndAlso (OperacionInfo.ImpLocTrasladoDescripcion IsNot Nothing AndAlso OperacionInfo.ImpLocTrasladoDescripcion <> String.Empty) Then
                If comprobante.Complemento Is Nothing Then comprobante.Complemento = New CFDLib.Entities.ComplementoEntity
                If comprobante.Complemento.ImpuestosLocales Is Nothing Then comprobante.Complemento.ImpuestosLocales = New CFDLib.Entities.ImpuestosLocalesEntity
                Dim tLocal As New CFDLib.Entities.TrasladoLocalEntity With {
                    .ImpLocTrasladado = OperacionInfo.ImpLocTrasladoDescripcion,
                    .TasadeTraslado = Convert.ToDouble(OperacionInfo.ImpLocTrasladoTasa),
                    .Importe = Convert.ToDouble(OperacionInfo.ImpLocTrasladoImporte)
                }
                If Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
                   String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0) Then
                    tLocal.Importe = tLocal.Importe / Convert.ToDouble(OperacionInfo.Paridad)
                End If
                comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Add(tLocal)
                ' TotaldeTraslados is the sum of every local transfer in the list, including an
                ' ISH entry added above. For example, 30 and 12 give 42. It is only computed when
                ' this block runs.
                comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Sum(Function(t) t.Importe)
            End If
            ' Always assigned, so any value the helper returns, including Nothing, overwrites the
            ' property.
            comprobante.ComplementoDetallista = Me.InformeComplementoDetallistaAddenda(OperacionInfo, AddendaInfo)

            ' Each complement lookup that returns something is attached, and Complemento is
            ' created on first need. The notaries lookup takes only the operation Id. The fiscal
            ' legends lookup takes BookId first, like the third-party one.
            ServiciosParciales = GetComplementoServiciosParciales(OperacionInfo.Id, OperacionInfo.BookId)
            If Not ServiciosParciales Is Nothing Then
                If comprobante.Complemento Is Nothing Then
                    comprobante.Complemento = New CFDLib.Entities.ComplementoEntity
                End If
                comprobante.Complemento.ServiciosParcialesContruccion = ServiciosParciales
            End If

            ComercioExterior = GetComplementoComercioExterior(OperacionInfo.Id, OperacionInfo.BookId)
            If Not ComercioExterior Is Nothing Then
                If comprobante.Complemento Is Nothing Then
                    comprobante.Complemento = New CFDLib.Entities.ComplementoEntity
                End If
                comprobante.Complemento.ComercioExteriorConstruccion = ComercioExterior
            End If

            INE = GetComplementoINE(OperacionInfo.Id, OperacionInfo.BookId)
            If Not INE Is Nothing Then
                If comprobante.Complemento Is Nothing Then
                    comprobante.Complemento = New CFDLib.Entities.ComplementoEntity
                End If
                comprobante.Complemento.INEConstruccion = INE
            End If

            Notarios = GetComplementoNotarios(OperacionInfo.Id)
            If Not Notarios Is Nothing Then
                If comprobante.Complemento Is Nothing Then
                    comprobante.Complemento = New CFDLib.Entities.ComplementoEntity
                End If
                comprobante.Complemento.NotariosPublicosEntity = Notarios
            End If

            VentaVehiculos = GetComplementoVentaVehiculos(OperacionInfo.Id, OperacionInfo.BookId)
            If Not VentaVehiculos Is Nothing Then
                If comprobante.Complemento Is Nothing Then
                    comprobante.Complemento = New CFDLib.Entities.ComplementoEntity
                End If
                comprobante.Complemento.VentaVehiculos = VentaVehiculos
            End If

            LeyendasFiscales = GetComplementoLeyendasFiscales(OperacionInfo.BookId, OperacionInfo.Id)
            If LeyendasFiscales IsNot Nothing Then
                If comprobante.Complemento Is Nothing Then
                    comprobante.Complemento = New CFDLib.Entities.ComplementoEntity
                End If
                comprobante.Complemento.LeyendasFiscales = LeyendasFiscales
            End If

            'VEHICULO USADO
            If OperacionInfo.Id > 0 Then
                Dim VehiculosUsadosDAO As New DataLayer.Complementos.CLS_VehiculosUsadosDAO With {
                    .ConnectionString = ConnectionString
                }
                Dim VehiculoUsado = VehiculosUsadosDAO.GetComplementoByOperationId(OperacionInfo.BookId, OperacionInfo.Id)
                If VehiculoUsado IsNot Nothing Then
                    If comprobante.Complemento Is Nothing Then
                        comprobante.Complemento = New CFDLib.Entities.ComplementoEntity
                    End If

                    ' A new library entity is filled by copying each field from the data-layer
                    ' record, so the two objects stay separate.
                    comprobante.Complemento.VehiculoUsado = New CFDLib.Entities.Complementos.VehiculoUsadoEntity()
                    comprobante.Complemento.VehiculoUsado.Version = VehiculoUsado.Version
                    comprobante.Complemento.VehiculoUsado.MontoAdquisicion = VehiculoUsado.MontoAdquisicion
                    comprobante.Complemento.VehiculoUsado.MontoEnajenacion = VehiculoUsado.MontoEnajenacion
                    comprobante.Complemento.VehiculoUsado.ClaveVehicular = VehiculoUsado.ClaveVehicular
                    comprobante.Complemento.VehiculoUsado.Marca = VehiculoUsado.Marca
                    comprobante.Complemento.VehiculoUsado.Tipo = VehiculoUsado.Tipo
                    comprobante.Complemento.VehiculoUsado.Modelo = VehiculoUsado.Modelo
                    comprobante.Complemento.VehiculoUsado.NumeroMotor = VehiculoUsado.NumeroMotor
                    comprobante.Complemento.VehiculoUsado.NumeroSerie = VehiculoUsado.NumeroSerie
                    comprobante.Complemento.VehiculoUsado.NIV = VehiculoUsado.NIV
                    comprobante.Complemento.VehiculoUsado.Valor = VehiculoUsado.Valor
                    comprobante.Complemento.VehiculoUsado.AduanaNumero = VehiculoUsado.AduanaNumero
                    comprobante.Complemento.VehiculoUsado.AduanaFecha = VehiculoUsado.AduanaFecha
                    comprobante.Complemento.VehiculoUsado.Aduana = VehiculoUsado.Aduana
                End If
            End If

            ' The header amounts were copied in pesos and are converted only here. For example, a
            ' Total of 23200 at Paridad 20 becomes 1160.
            If Not (String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.MXN, True) = 0 OrElse
               String.Compare(OperacionInfo.Moneda.Trim, CFDLib.Enumerations.monedas.PESOS, True) = 0) Then
                comprobante.SubTotal /= Convert.ToDouble(OperacionInfo.Paridad)
                comprobante.Descuento /= Convert.ToDouble(OperacionInfo.Paridad)
                comprobante.Total /= Convert.ToDouble(OperacionInfo.Paridad)
            End If

            ' Moneda is stored as given, without the trimming used in the comparisons. TipoCambio
            ' is set even for peso invoices.
            comprobante.Moneda = OperacionInfo.Moneda
            comprobante.TipoCambio = Convert.ToDouble(OperacionInfo.Paridad)

            ' Only reached when every step succeeded. On failure the exception leaves before the
            ' Return, so the method never returns Nothing normally.
            result = comprobante33

        Catch ex As Exception
            ' Wraps every error, including the two validation messages above, in a new plain
            ' Exception after writing the text to the console. Only ex.Message is kept, not the
            ' original exception as InnerException.
            Dim msg = String.Format("No ha sido posible converir la factura al tipo de datos CFD. Error: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return result
    End Function

End Class
