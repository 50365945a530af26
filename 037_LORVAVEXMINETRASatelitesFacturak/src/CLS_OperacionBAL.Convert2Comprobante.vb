' Converts a business-layer invoice operation, its issuing company and an addenda into a CFDLib
' ComprobanteEntity, the schema object for an electronic invoice. Convert2Comprobante copies the
' header fields, then builds the concepts from the detail lines, then the issuer, the issue
' location, the receiver, the federal transferred and withheld taxes and the local taxes. Last it
' attaches the complements, which come from helper methods and a DAO keyed by the operation Id and
' BookId. When the currency is neither PESOS nor MXN, each amount it copies is divided by the
' operation's Paridad, so the result is expressed in the invoice currency. IEPS amounts are
' gathered per rate in a local hashtable during the detail loop and become tax entries afterwards.
Imports CFDLib.Entities.Complementos
Imports System.Linq
Imports CFDLib.Entities
Imports CFDLib.Entities.Servicios_parciales_construccion
Imports CFDLib.Entities.ComercioExteriorConstruccion
Imports CFDLib.Entities.INEConstruccion
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Comercio
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Conceptos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Conceptos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Operacion

Partial Public Class CLS_OperacionBAL

#Region "Métodos de conversión de la operación (entidad de negocio) a objetos de CFDLib (esquemas)"

    ''' <summary>
    ''' Builds the comprobante in a fixed order: the concepts come before the taxes, because the
    ''' IEPS-per-rate totals are collected while the detail lines are walked. The currency
    ''' conversion of SubTotal, Descuento and Total happens only at the end, so those three fields
    ''' hold peso amounts until then. Any exception, including the two validation checks below, is
    ''' caught and rethrown with the method name prefixed.
    ''' </summary>
    Public Function Convert2Comprobante(OperacionInfo As CLS_OperacionInfo, EmisorInfo As CLS_CompaniaInfo, AddendaInfo As CLS_AddendaInfo) As ComprobanteEntity
        ' Stays Nothing only if construction never starts; on any failure the method throws
        ' instead of returning.
        Dim Comprobante As ComprobanteEntity = Nothing

        Try
            ' Rejected before anything is built. The message reaches the caller prefixed by the
            ' catch block.
            If OperacionInfo Is Nothing Then Throw New Exception("No recibí un objeto OperacionInfo")
            ' A non-empty Detalle is required even though every line could still be marked
            ' ExcludeDelCFD, which would leave Conceptos as an empty list.
            If OperacionInfo.Detalle Is Nothing OrElse OperacionInfo.Detalle.Count <= 0 Then Throw New Exception("No se han indicado conceptos [DETALLE] para la factura.")

            ' Maps an IEPS percentage to the accumulated IEPS amount of all included lines at that
            ' rate. It is filled in the detail loop and read when the transferred taxes are built.
            Dim htIeps As New Hashtable()

            Comprobante = New ComprobanteEntity()
            ' Maps the stored version code to the CFD schema version string. Both "4" and "3.2",
            ' as well as an empty value, give 3.2. Any other code leaves Version unassigned by
            ' this method.
            Select Case CStr(OperacionInfo.Version)
                Case "0"
                    Comprobante.Version = "2.0"
                Case "1"
                    Comprobante.Version = "3.0"
                Case "2"
                    Comprobante.Version = "2.2"
                Case "", "3.2"
                    Comprobante.Version = "3.2"
                Case "4"
                    Comprobante.Version = "3.2"
            End Select
            ' Uses the calendar day of InvoiceDate combined with the current clock time as the
            ' default issue timestamp.
            Comprobante.Fecha = New DateTime(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)
            ' FechaFactura replaces the default only when it is not in the future and no more than
            ' 72 hours old. For example, a FechaFactura 80 hours ago fails the second test, so the
            ' InvoiceDate day with the current time is kept.
            If OperacionInfo.FechaFactura <= Now AndAlso Not (OperacionInfo.FechaFactura < Now.AddHours(-72)) Then
                Comprobante.Fecha = OperacionInfo.FechaFactura
            End If
            Comprobante.CondicionesDePago = OperacionInfo.CondicionesPago
            Comprobante.Descuento = OperacionInfo.DescuentoImporte
            Comprobante.FormaDePago = OperacionInfo.FormaPago
            ' Trimmed, unlike the neighbouring text fields, which are copied as they are.
            Comprobante.MetodoDePago = OperacionInfo.MetodoPago.Trim()
            Comprobante.MotivoDescuento = OperacionInfo.MotivoDescuento
            ' SubTotal, Descuento and Total are copied in the operation's original amounts here
            ' and divided by Paridad near the end of the method.
            Comprobante.SubTotal = OperacionInfo.Subtotal
            Comprobante.Total = OperacionInfo.TotalImporte
            Comprobante.FechaFolioFiscalOrig = OperacionInfo.FechaFolioFiscalOriginal
            Comprobante.FolioFiscalOrig = OperacionInfo.FolioFiscalOriginal
            Comprobante.MontoFolioFiscalOrig = OperacionInfo.MontoFolioFiscalOriginal
            ' An account number of "0" is treated the same as no account, so NumCtaPago is left
            ' unset.
            If Not String.IsNullOrEmpty(OperacionInfo.NumCtaPago) AndAlso OperacionInfo.NumCtaPago <> "0" Then
                Comprobante.NumCtaPago = OperacionInfo.NumCtaPago
            End If
            Comprobante.SerieFolioFiscalOrig = OperacionInfo.SerieFolioFiscalOriginal
            ' Only Ingreso, Egreso and Traslado are mapped. Any other TipoCfd leaves
            ' TipoDeComprobante unassigned here.
            Select Case OperacionInfo.TipoComprobante.TipoCfd
                Case TypeCFD.Ingreso
                    Comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.ingreso
                Case TypeCFD.Egreso
                    Comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.egreso
                Case TypeCFD.Traslado
                    Comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.traslado
            End Select

            'Estableciendo los conceptos de la operación
            Comprobante.Conceptos = New List(Of ConceptoEntity)()
            ' Each included detail line becomes one ConceptoEntity. Lines with ExcluirDelCFD set
            ' are skipped entirely, including their IEPS contribution.
            For Each _itemDetalle As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                If Not _itemDetalle.ExcluirDelCFD Then
                    ' Identificacion is the default identifier; it is replaced below by Codigo
                    ' when Codigo is not blank.
                    Dim _concepto As New ConceptoEntity() With {
                    .Cantidad = _itemDetalle.Cantidad,
                    .Descripcion = _itemDetalle.Descripcion,
                    .ValorUnitario = _itemDetalle.ValorUnitario,
                    .Importe = _itemDetalle.Importe,
                    .Unidad = _itemDetalle.Unidades,
                    .NoIdentificacion = _itemDetalle.Identificacion
                }

                    ' Codigo wins over Identificacion whenever it has any non-space character.
                    If _itemDetalle.Codigo.Trim() <> "" Then
                        _concepto.NoIdentificacion = _itemDetalle.Codigo
                    End If

                    'Convertiendo a la moneda utilizada en la factura
                    If String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0 Then
                        ' Divides peso amounts by the exchange rate. For example, an Importe of
                        ' 2000 with Paridad 20 becomes 100 in the invoice currency.
                        _concepto.ValorUnitario = _concepto.ValorUnitario / OperacionInfo.Paridad
                        _concepto.Importe = _concepto.Importe / OperacionInfo.Paridad
                    End If

                    'Estableciendo la información aduanera del artículo
                    If Not String.IsNullOrEmpty(_itemDetalle.Pedimento.Trim()) Then
                        ' Delegates building the customs information to
                        ' GetConceptoInformacionAduanera, using the line's pedimento number, date
                        ' and customs office.
                        _concepto.InformacionAduanera = GetConceptoInformacionAduanera(_itemDetalle.Pedimento, _itemDetalle.FhaPedimento, _itemDetalle.AduanaPedimento)
                    End If

                    'Estableciendo la cuenta predial
                    If Not String.IsNullOrEmpty(_itemDetalle.CuentaPredial.Trim()) Then
                        ' Several property-tax accounts can share one field, separated by single
                        ' spaces. For example, "A1 B2" gives two CuentaPredialEntity items, while
                        ' two adjacent spaces give an extra empty entry.
                        Dim arCuentasPredial As Array = Split(_itemDetalle.CuentaPredial, " ")
                        _concepto.CuentaPredial = New List(Of CuentaPredialEntity)()
                        For idx As Integer = 0 To arCuentasPredial.Length - 1
                            _concepto.CuentaPredial.Add(New CuentaPredialEntity With {.CuentaPredial = arCuentasPredial(idx)})
                        Next
                    End If

                    'Sección de averiguación del IEPS Tasa y su importe
                    If _itemDetalle.IepsPorcentaje > 0 AndAlso _itemDetalle.IepsImporte > 0 Then
                        ' Accumulates per rate. For example, two lines at rate 8 with amounts 10
                        ' and 5 end up as a single entry 8 -> 15.
                        If htIeps.Contains(_itemDetalle.IepsPorcentaje) Then
                            Dim ImporteIeps As Decimal = CType(htIeps(_itemDetalle.IepsPorcentaje), Decimal)
                            htIeps(_itemDetalle.IepsPorcentaje) = ImporteIeps + _itemDetalle.IepsImporte
                        Else
                            htIeps.Add(_itemDetalle.IepsPorcentaje, _itemDetalle.IepsImporte)
                        End If
                    End If

                    ' Added after all adjustments, so the stored concept already carries the
                    ' converted amounts, the customs data and the property-tax data.
                    Comprobante.Conceptos.Add(_concepto)

                End If
            Next

            'Estableciendo el emisor del documento
            Comprobante.Emisor = New EmisorEntity
            ' The issuer's RFC and name come from EmisorInfo, but the tax regime comes from the
            ' global gGeneralConfig.
            Comprobante.Emisor.RFC = EmisorInfo.Rfc
            Comprobante.Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim
            Comprobante.Emisor.Nombre = EmisorInfo.RazonSocial
            Comprobante.Emisor.DomicilioFiscal = New UbicacionEntity
            'Estableciendo el domicilio fiscal del emisor de los documentos
            Comprobante.Emisor.DomicilioFiscal.Calle = EmisorInfo.DomicilioFical.Calle
            Comprobante.Emisor.DomicilioFiscal.NoExterior = EmisorInfo.DomicilioFical.noExterior
            Comprobante.Emisor.DomicilioFiscal.NoInterior = EmisorInfo.DomicilioFical.noInterior
            Comprobante.Emisor.DomicilioFiscal.Colonia = EmisorInfo.DomicilioFical.Colonia
            Comprobante.Emisor.DomicilioFiscal.Localidad = EmisorInfo.DomicilioFical.Localidad
            Comprobante.Emisor.DomicilioFiscal.Referencia = EmisorInfo.DomicilioFical.Referencia
            Comprobante.Emisor.DomicilioFiscal.Municipio = EmisorInfo.DomicilioFical.Municipio
            Comprobante.Emisor.DomicilioFiscal.Estado = EmisorInfo.DomicilioFical.Estado
            Comprobante.Emisor.DomicilioFiscal.Pais = EmisorInfo.DomicilioFical.Pais
            Comprobante.Emisor.DomicilioFiscal.CodigoPostal = EmisorInfo.DomicilioFical.CodigoPostal
            'Estableciendo el domicilio expedido (en) del emisor
            Comprobante.Emisor.ExpedidoEn = New UbicacionEntity
            ' The issue location comes from the operation rather than the company, so one issuer
            ' can invoice from several places.
            Comprobante.Emisor.ExpedidoEn.Calle = OperacionInfo.ExpedidoEn.Calle
            Comprobante.Emisor.ExpedidoEn.NoExterior = OperacionInfo.ExpedidoEn.NoExterior
            Comprobante.Emisor.ExpedidoEn.NoInterior = OperacionInfo.ExpedidoEn.NoInterior
            Comprobante.Emisor.ExpedidoEn.Colonia = OperacionInfo.ExpedidoEn.Colonia
            Comprobante.Emisor.ExpedidoEn.Localidad = OperacionInfo.ExpedidoEn.Localidad
            Comprobante.Emisor.ExpedidoEn.Referencia = OperacionInfo.ExpedidoEn.Referencia
            Comprobante.Emisor.ExpedidoEn.Municipio = OperacionInfo.ExpedidoEn.Municipio
            Comprobante.Emisor.ExpedidoEn.Estado = OperacionInfo.ExpedidoEn.Estado
            Comprobante.Emisor.ExpedidoEn.Pais = OperacionInfo.ExpedidoEn.Pais
            Comprobante.Emisor.ExpedidoEn.CodigoPostal = OperacionInfo.ExpedidoEn.CodigoPostal
            Comprobante.Emisor.ExpedidoEn.LugarExpedicion = OperacionInfo.ExpedidoEn.LugarExpedicion
            ' LugarExpedicion is stored both on ExpedidoEn and at comprobante level.
            Comprobante.LugarExpedicion = OperacionInfo.ExpedidoEn.LugarExpedicion

            'Estableciendo el receptor del documento
            Comprobante.Receptor = New ReceptorEntity
            ' Receiver identity, email and fiscal address all come from OperacionInfo.Receptor.
            Comprobante.Receptor.RFC = OperacionInfo.Receptor.Rfc
            Comprobante.Receptor.Nombre = OperacionInfo.Receptor.RazonSocial
            Comprobante.Receptor.Email = OperacionInfo.Receptor.Email
            Comprobante.Receptor.Domicilio = New UbicacionEntity
            Comprobante.Receptor.Domicilio.Calle = OperacionInfo.Receptor.DomicilioFical.Calle
            Comprobante.Receptor.Domicilio.NoExterior = OperacionInfo.Receptor.DomicilioFical.noExterior
            Comprobante.Receptor.Domicilio.NoInterior = OperacionInfo.Receptor.DomicilioFical.noInterior
            Comprobante.Receptor.Domicilio.Colonia = OperacionInfo.Receptor.DomicilioFical.Colonia
            Comprobante.Receptor.Domicilio.Localidad = OperacionInfo.Receptor.DomicilioFical.Localidad
            Comprobante.Receptor.Domicilio.Referencia = OperacionInfo.Receptor.DomicilioFical.Referencia
            Comprobante.Receptor.Domicilio.Municipio = OperacionInfo.Receptor.DomicilioFical.Municipio
            Comprobante.Receptor.Domicilio.Estado = OperacionInfo.Receptor.DomicilioFical.Estado
            Comprobante.Receptor.Domicilio.Pais = OperacionInfo.Receptor.DomicilioFical.Pais
            Comprobante.Receptor.Domicilio.CodigoPostal = OperacionInfo.Receptor.DomicilioFical.CodigoPostal

            'Sección y elementos de impuestos
            Comprobante.Impuestos = New ImpuestosEntity()

            'Sección de Traslados y sus elementos (IVA)
            Comprobante.Impuestos.Traslados = New List(Of TrasladoEntity)()
            ' The IVA transfer entry is always added, even when TotalIva is zero. Its rate is the
            ' operation-level TasaIva rather than anything per line.
            Dim ivaTraslado As New TrasladoEntity With {
                .Tasa = OperacionInfo.TasaIva
            }
            'Convirtiendo el importe total de impuestos a la moneda utilizada en la factura
            If String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0 Then
                ivaTraslado.Importe = OperacionInfo.TotalIva / OperacionInfo.Paridad
            Else
                ivaTraslado.Importe = OperacionInfo.TotalIva
            End If
            ' The variable is reused below, but each IEPS entry gets a New TrasladoEntity, so this
            ' IVA entry is not modified afterwards.
            Comprobante.Impuestos.Traslados.Add(ivaTraslado)
            'Validando si hubo impuestos que aplicaron por trabajar con la frontera del Norte
            If htIeps IsNot Nothing AndAlso htIeps.Count > 0 Then
                ' Emits one IEPS transfer per accumulated rate. Hashtable enumeration order is not
                ' defined, so the order of these entries among the Traslados is not fixed.
                For Each key As Object In htIeps.Keys
                    ivaTraslado = New TrasladoEntity()
                    With ivaTraslado
                        .Impuesto = CFDLib.Enumerations.enumImpuestoTraslado.IEPS
                        ' The hashtable key is the IEPS percentage stored during the detail loop.
                        .Tasa = CType(key, Double)
                        ' IIf evaluates both branches and returns Object; the result is the
                        ' accumulated amount, divided by Paridad for foreign currency.
                        .Importe = IIf(String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0, htIeps(key) / OperacionInfo.Paridad, htIeps(key))
                    End With
                    Comprobante.Impuestos.Traslados.Add(ivaTraslado)
                Next
            Else
                'El contribuyente emisor no tiene permisos para trabajar en la Frontera norte y emitir IEPS
                If OperacionInfo.IepsImporte > 0 Then
                    ' Fallback used when no detail line carried a positive IEPS: a single entry
                    ' built from the operation-level IEPS totals.
                    ivaTraslado = New TrasladoEntity()
                    With ivaTraslado
                        .Impuesto = CFDLib.Enumerations.enumImpuestoTraslado.IEPS
                        .Tasa = OperacionInfo.IepsPorciento
                        .Importe = IIf(String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0, OperacionInfo.IepsImporte / OperacionInfo.Paridad, OperacionInfo.IepsImporte)
                    End With
                    Comprobante.Impuestos.Traslados.Add(ivaTraslado)
                End If
            End If


            'Sección de retenciones y sus elementos ISR, IVA
            Comprobante.Impuestos.Retenciones = New List(Of RetencionEntity)()
            ' The retention list is always created, but an entry is added only when the retained
            ' amount is positive.
            If OperacionInfo.IsrRetenido > 0 Then
                Dim isrRetencion As New RetencionEntity With {
                    .Impuesto = CFDLib.Enumerations.enumImpuestoRetencion.ISR,
                    .Importe = OperacionInfo.IsrRetenido
                }
                'Convirtiendo el importe total de impuestos a la moneda utilizada en la factura
                If String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0 Then
                    isrRetencion.Importe = isrRetencion.Importe / OperacionInfo.Paridad
                End If
                Comprobante.Impuestos.Retenciones.Add(isrRetencion)
            End If
            ' IVA withholding follows the same rule as ISR: it is added only when positive and
            ' converted for foreign currency.
            If OperacionInfo.IvaRetenido > 0 Then
                Dim ivaRetencion As New RetencionEntity With {
                    .Impuesto = CFDLib.Enumerations.enumImpuestoRetencion.IVA,
                    .Importe = OperacionInfo.IvaRetenido
                }
                'Convirtiendo el importe total de impuestos a la moneda utilizada en la factura
                If String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0 Then
                    ivaRetencion.Importe = ivaRetencion.Importe / OperacionInfo.Paridad
                End If
                Comprobante.Impuestos.Retenciones.Add(ivaRetencion)
            End If

            'Estableciendo el traslado local (ISH) en la sección de complementos
            If OperacionInfo.ISHImporte > 0 AndAlso OperacionInfo.ISHPorciento > 0 Then
                Comprobante.Complemento = New ComplementoEntity()
                Comprobante.Complemento.ImpuestosLocales = New ImpuestosLocalesEntity()
                Dim ishTrasladoLocal As New TrasladoLocalEntity() With {
                .ImpLocTrasladado = "ISH",
                .TasadeTraslado = OperacionInfo.ISHPorciento,
                .Importe = OperacionInfo.ISHImporte
            }
                'Convirtiendo el importe total de impuestos a la moneda utilizada en la factura
                If String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0 Then
                    ishTrasladoLocal.Importe = ishTrasladoLocal.Importe / OperacionInfo.Paridad
                End If

                Comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Add(ishTrasladoLocal)
                ' With only ISH present, the local transfer total equals the converted ISH amount.
                ' It is recomputed below if another local transfer is added.
                Comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = ishTrasladoLocal.Importe
            End If

            ' The local retention reuses any Complemento and ImpuestosLocales already created for
            ' ISH, and creates them only when missing.
            If OperacionInfo.ImpLocRetenidoImporte > 0 AndAlso OperacionInfo.ImpLocRetenidoTasa > 0 Then
                If Comprobante.Complemento Is Nothing Then
                    Comprobante.Complemento = New ComplementoEntity()
                End If
                If Comprobante.Complemento.ImpuestosLocales Is Nothing Then
                    Comprobante.Complemento.ImpuestosLocales = New ImpuestosLocalesEntity
                End If

                Dim localRetained As New RetencionLocalEntity() With {
                    .ImpLocRetenido = OperacionInfo.ImpLocRetenidoDescripcion,
                    .TasadeRetencion = OperacionInfo.ImpLocRetenidoTasa,
                    .Importe = OperacionInfo.ImpLocRetenidoImporte
                }
                'Convirtiendo el importe total de impuestos a la moneda utilizada en la factura
                If String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0 Then
                    localRetained.Importe = localRetained.Importe / OperacionInfo.Paridad
                End If

                Comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Add(localRetained)
            End If

            Dim localTranslatedImporte = 0.0
            ' This local transfer requires a description and a positive amount; unlike ISH, its
            ' rate is not checked.
            If OperacionInfo.ImpLocTrasladoImporte > 0 AndAlso Not String.IsNullOrEmpty(OperacionInfo.ImpLocTrasladoDescripcion) Then
                If Comprobante.Complemento Is Nothing Then
                    Comprobante.Complemento = New ComplementoEntity()
                End If
                If Comprobante.Complemento.ImpuestosLocales Is Nothing Then
                    Comprobante.Complemento.ImpuestosLocales = New ImpuestosLocalesEntity
                End If

                Dim localTranslated As New TrasladoLocalEntity() With {
                    .ImpLocTrasladado = OperacionInfo.ImpLocTrasladoDescripcion,
                    .TasadeTraslado = OperacionInfo.ImpLocTrasladoTasa,
                    .Importe = OperacionInfo.ImpLocTrasladoImporte
                }
                'Convirtiendo el importe total de impuestos a la moneda utilizada en la factura
                If String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0 Then
                    localTranslated.Importe = localTranslated.Importe / OperacionInfo.Paridad
                End If

                Comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Add(localTranslated)
                ' TotaldeTraslados is the sum of every local transfer, including an ISH entry
                ' added above.
                Comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = Comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Sum(Function(t) t.Importe)
                ' Keeps the converted amount of this local transfer.
                localTranslatedImporte = localTranslated.Importe
            End If

            'Estableciendo el complemento Detallista en caso de tratarse de una factura Detallista
            Comprobante.ComplementoDetallista = GetComplementoDetallista(OperacionInfo, AddendaInfo)

            'Completando el complemento de servicios parciales de construcción
            Dim _complementoServiciosParciales As List(Of CLS_ServiciosParcialesEntity) = GetComplementoServiciosParciales(OperacionInfo.Id, OperacionInfo.BookId)
            If _complementoServiciosParciales IsNot Nothing Then
                If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New ComplementoEntity()
                Comprobante.Complemento.ServiciosParcialesContruccion = _complementoServiciosParciales
            End If

            'Completando el complemento de comercio exterior
            Dim _complementoComercioExterior As List(Of CLS_ComercioExteriorEntity) = GetComplementoComercioExterior(OperacionInfo.Id, OperacionInfo.BookId)
            If _complementoComercioExterior IsNot Nothing Then
                If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New ComplementoEntity()
                Comprobante.Complemento.ComercioExteriorConstruccion = _complementoComercioExterior
            End If

            'Completando el complemento de INE
            Dim _complementoINE As List(Of CLS_INEEntity) = GetComplementoINE(OperacionInfo.Id, OperacionInfo.BookId)
            If _complementoINE IsNot Nothing Then
                If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New ComplementoEntity()
                Comprobante.Complemento.INEConstruccion = _complementoINE
            End If

            'Estableciendo el complemento de Notarios Públicos
            Dim _complementoNotarios As CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity = GetComplementoNotarios(OperacionInfo.Id)
            If _complementoNotarios IsNot Nothing Then
                If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New ComplementoEntity()
                Comprobante.Complemento.NotariosPublicosEntity = _complementoNotarios
            End If

            'Agregando el complemento de Ventas de Vehículos Nuevos
            Dim _complementoVehiculosNuevos As CFDLib.Entities.Complementos.VentaVehiculosEntity = GetComplementoVentaVehiculos(OperacionInfo.Id, OperacionInfo.BookId)
            'Completando el complemento de Ventas de vehículos
            If _complementoVehiculosNuevos IsNot Nothing Then
                If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New ComplementoEntity()
                Comprobante.Complemento.VentaVehiculos = _complementoVehiculosNuevos
            End If

            'Estableciendo el complemento de vehículos usados
            If OperacionInfo.Id > 0 Then
                Dim _vehiculosUsadoDAO As New CLS_VehiculosUsadosDAO With {
                    .ConnectionString = Me.ConnectionString
                }
                Dim _complemento As CLS_VehiculoUsadoInfo = _vehiculosUsadoDAO.GetComplementoByOperationId(OperacionInfo.BookId, OperacionInfo.Id)
                If _complemento IsNot Nothing Then
                    If Comprobante.Complemento Is Nothing Then Comprobante.Complemento = New ComplementoEntity()
                    ' Copies the used-vehicle data field by field into CFDLib's own entity type.
                    Comprobante.Complemento.VehiculoUsado = New CFDLib.Entities.Complementos.VehiculoUsadoEntity
                    Comprobante.Complemento.VehiculoUsado.Version = _complemento.Version
                    Comprobante.Complemento.VehiculoUsado.MontoAdquisicion = _complemento.MontoAdquisicion
                    Comprobante.Complemento.VehiculoUsado.MontoEnajenacion = _complemento.MontoEnajenacion
                    Comprobante.Complemento.VehiculoUsado.ClaveVehicular = _complemento.ClaveVehicular
                    Comprobante.Complemento.VehiculoUsado.Marca = _complemento.Marca
                    Comprobante.Complemento.VehiculoUsado.Tipo = _complemento.Tipo
                    Comprobante.Complemento.VehiculoUsado.Modelo = _complemento.Modelo
                    Comprobante.Complemento.VehiculoUsado.NumeroMotor = _complemento.NumeroMotor
                    Comprobante.Complemento.VehiculoUsado.NumeroSerie = _complemento.NumeroSerie
                    Comprobante.Complemento.VehiculoUsado.NIV = _complemento.NIV
                    Comprobante.Complemento.VehiculoUsado.Valor = _complemento.Valor
                    Comprobante.Complemento.VehiculoUsado.AduanaNumero = _complemento.AduanaNumero
                    Comprobante.Complemento.VehiculoUsado.AduanaFecha = _complemento.AduanaFecha
                    Comprobante.Complemento.VehiculoUsado.Aduana = _complemento.Aduana
                End If
            End If
            'Asignando los valores totales y tipo de moneda en caso de ser diferentes a la predeterminda en CFDLib
            If String.Compare(OperacionInfo.Moneda.Trim(), "PESOS", True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), "MXN", True) <> 0 Then
                Comprobante.SubTotal = Comprobante.SubTotal / OperacionInfo.Paridad
                Comprobante.Descuento = Comprobante.Descuento / OperacionInfo.Paridad
                Comprobante.Total = Comprobante.Total / OperacionInfo.Paridad
            End If
            ' Moneda and TipoCambio are set for every invoice, pesos included, with Moneda copied
            ' untrimmed.
            Comprobante.Moneda = OperacionInfo.Moneda
            Comprobante.TipoCambio = OperacionInfo.Paridad

        Catch ex As Exception
            ' Only the message is kept: the new exception carries the method name and the original
            ' text, without the original exception attached.
            Dim msg As String = String.Format("CLS_OperacionBAL.Convert2Comprobante: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        ' Reached only when no exception was thrown, so the returned comprobante is fully built.
        Return Comprobante
    End Function

#End Region

End Class
