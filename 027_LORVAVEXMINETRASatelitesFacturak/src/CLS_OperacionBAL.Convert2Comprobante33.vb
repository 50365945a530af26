' Builds a CFDI 3.3 Comprobante entity from an operation and its issuing company.
' Convert2Comprobante33 validates the input and fills the header, related-CFDI, issuer and
' receiver data. It then turns each detail line into a Concepto, merging that line's traslados and
' retenciones into a header summary and running totals. Local taxes and the complements from
' sibling helpers follow. SubTotal and Descuento are then replaced by sums of rounded concept
' values, and IVA amounts move by single cents so the computed total meets the declared one.
' Shared state read: gGeneralConfig, m_OperacionDAO, m_SeriesBookId, ConnectionString and
' m_ErrorLimites.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Math
Imports LORVAVEX.EVRERA.BusinessLayer
Imports ThoughtWorks.QRCode.Codec
Imports CFDLib.Shared
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports CFDLib.Entities.Servicios_parciales_construccion
Imports CFDLib.Entities.ComercioExteriorConstruccion
Imports CFDLib.Entities.INEConstruccion
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports CFDLib.Entities.Cfd33
Imports CFDLib.Entities.Complementos
Imports CFDLib.Entities.NotariosPublicosEntity


Partial Public Class CLS_OperacionBAL

#Region "Factura 3.3"

    ''' <summary>
    ''' Returns a new Comprobante. OperacionInfo must be non-null and have at least one detail line.
    ''' Its Sucursal, Moneda, ExpedidoEn and Receptor, and each line's ClaveProdServ, ClaveUnidad,
    ''' Pedimento and CuentaPredial, are dereferenced without null checks, so a missing one ends in
    ''' the outer Catch. For a currency other than MXN/MXP, amounts are divided by Paridad where
    ''' they are set.
    ''' </summary>
    Public Function Convert2Comprobante33(OperacionInfo As CLS_OperacionInfo, EmisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo, AddendaInfo As CLS_AddendaInfo) As CFDLib.Entities.Cfd33.Comprobante
        ' Declared outside the Try so the final Return can reach it; it is only assigned after
        ' both input checks pass.
        Dim comprobanteCFD As CFDLib.Entities.Cfd33.Comprobante
        Try
            ' Rejected before any lookup; this message, like every other error here, is later
            ' prefixed by the outer Catch.
            If OperacionInfo Is Nothing Then
                Throw New Exception("La factura a timbrar es nula.")
            End If

            ' A null or empty Detail list is refused here. Lines flagged ExcluirDelCFD are only
            ' skipped later, so an invoice whose every line is excluded passes this check and
            ' yields no conceptos.
            If OperacionInfo.Detalle Is Nothing OrElse OperacionInfo.Detalle.Count <= 0 Then
                Throw New Exception("La factura no tiene detalle")
            End If

            ' Keyed by a line's IepsPorcentaje, valued with the summed converted IEPS amount of
            ' lines at that rate; e.g. two lines at 8 with 10 and 5 leave key 8 holding 15.
            Dim relaciones_iepsporciento As New Hashtable

            Dim ComprobanteVersion As New CFDLib.Entities.Cfd33.Comprobante

            comprobanteCFD = ComprobanteVersion
            ' Version is only written when the global configuration selects 3.3; under any other
            ' setting the entity keeps whatever Version its constructor gives.
            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.eVersion33 Then
                comprobanteCFD.Version = "3.3"
            End If

            Dim sucursalBal = New BusinessLayer.CLS_SucursalBAL
            ' All branches are loaded and filtered by the operation's branch Id. zona(0) is read
            ' below without a count check, so an unknown branch Id raises an index error that the
            ' outer Catch rewraps.
            Dim zona As List(Of CLS_SurcursalInfo) = sucursalBal.GetSucursales.Where(Function(w) w.Id = OperacionInfo.Sucursal.Id).ToList

            Dim date_server As Date = OperacionInfo.InvoiceDate
            ' Takes the calendar day of InvoiceDate and the current clock time, e.g. invoice day D
            ' with the server at 14:05:09 gives D 14:05:09.
            Dim fecha_fac As Date = New Date(date_server.Year, date_server.Month, date_server.Day, Now.Hour, Now.Minute, Now.Second)

            ' When the branch has a zone id, the value is converted from server local time (an
            ' Unspecified Kind is read as local) into that zone, which can move it across
            ' midnight.
            If Not String.IsNullOrWhiteSpace(zona(0).ZonaHoraria) Then
                fecha_fac = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(fecha_fac, zona(0).ZonaHoraria)
            End If

            ' Rebuilding from parts drops fractional seconds and the DateTime Kind, leaving a
            ' whole-second timestamp.
            comprobanteCFD.Fecha = New Date(fecha_fac.Year, fecha_fac.Month, fecha_fac.Day, fecha_fac.Hour, fecha_fac.Minute, fecha_fac.Second)
            ' FechaFactura only overrides the date just set when it lies within the last 72 hours
            ' and not in the future; e.g. a FechaFactura 80 hours old leaves the InvoiceDate-based
            ' value in place.
            If OperacionInfo.FechaFactura <= Now AndAlso OperacionInfo.FechaFactura >= Now.AddHours(-72) Then
                ' A midnight time is treated as a date without a time: its day is combined with
                ' the current clock time and then zone-converted, like the InvoiceDate path above.
                If OperacionInfo.FechaFactura.Hour = 0 AndAlso OperacionInfo.FechaFactura.Minute = 0 AndAlso OperacionInfo.FechaFactura.Second = 0 Then
                    date_server = New Date(OperacionInfo.FechaFactura.Year, OperacionInfo.FechaFactura.Month, OperacionInfo.FechaFactura.Day, Now.Hour, Now.Minute, Now.Second)
                    If Not String.IsNullOrWhiteSpace(zona(0).ZonaHoraria) Then
                        date_server = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(date_server, zona(0).ZonaHoraria)
                    End If

                    comprobanteCFD.Fecha = New Date(date_server.Year, date_server.Month, date_server.Day, date_server.Hour, date_server.Minute, date_server.Second)
                Else
                    ' A FechaFactura that carries a time keeps it, converted to the branch zone
                    ' when one is set.
                    comprobanteCFD.Fecha = If(Not String.IsNullOrWhiteSpace(zona(0).ZonaHoraria), TimeZoneInfo.ConvertTimeBySystemTimeZoneId(OperacionInfo.FechaFactura, zona(0).ZonaHoraria), OperacionInfo.FechaFactura)
                End If
            End If

            If OperacionInfo.FormaPago IsNot Nothing Then
                comprobanteCFD.FormaPago = OperacionInfo.FormaPago
            End If
            ' Provisional; the sum of rounded concept imports replaces it near the end.
            comprobanteCFD.SubTotal = OperacionInfo.Subtotal
            ' Also provisional: Descuento is reassigned from the per-line discounts later, even
            ' when that sum is zero.
            If OperacionInfo.DescuentoImporte > 0 Then
                comprobanteCFD.Descuento = OperacionInfo.DescuentoImporte
            End If
            ' Moneda must be non-null because it is trimmed here; TipoCambio below is written only
            ' for a positive Paridad.
            comprobanteCFD.Moneda = OperacionInfo.Moneda.Trim
            If OperacionInfo.Paridad > 0 Then
                comprobanteCFD.TipoCambio = OperacionInfo.Paridad
            End If
            ' Provisional Total taken from the operation; it is divided by Paridad for a foreign
            ' currency and then checked against the computed parts at the end.
            comprobanteCFD.Total = OperacionInfo.TotalImporte

            ' Maps the voucher kind to its one-letter code; any other TipoCfd leaves
            ' TipoDeComprobante unset, and "T" later zeroes the money totals.
            Select Case OperacionInfo.TipoComprobante.TipoCfd
                Case TypeCFD.Ingreso
                    comprobanteCFD.TipoDeComprobante = "I"
                Case TypeCFD.Egreso
                    comprobanteCFD.TipoDeComprobante = "E"
                Case TypeCFD.Traslado
                    comprobanteCFD.TipoDeComprobante = "T"
                Case TypeCFD.Nomina
                    comprobanteCFD.TipoDeComprobante = "N"
                Case TypeCFD.Pago
                    comprobanteCFD.TipoDeComprobante = "P"
            End Select

            If OperacionInfo.MetodoPago IsNot Nothing Then
                comprobanteCFD.MetodoPago = OperacionInfo.MetodoPago.Trim()
            End If
            ' Place of issue is the issuing location's postal code, which must be non-null.
            comprobanteCFD.LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim

            ' The container is created for every invoice; TipoRelacion and the UUID list are
            ' filled only when both the relation type and the UUID text are non-empty.
            comprobanteCFD.CfdiRelacionados = New CFDLib.Entities.Cfd33.CfdiRelacionados
            If Not String.IsNullOrEmpty(OperacionInfo.TipoRelacionCFDIRelacionado) AndAlso _
                        Not String.IsNullOrEmpty(OperacionInfo.UUIDCFDIRelacionado) Then

                comprobanteCFD.CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim()

                If OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                    Dim Cfdi As New List(Of CFDLib.Entities.Cfd33.CfdiRelacionado)
                    Dim uuids As New List(Of String)

                    ' The text is a comma-separated list. An entry shorter than 36 characters, the
                    ' length of a hyphenated UUID, is taken as a control number and looked up in
                    ' series book m_SeriesBookId. A longer entry is used as the UUID after
                    ' trimming. E.g. "A15,<36-char uuid>" yields two relations, and an A15 with no
                    ' match throws an error naming it. The length test runs on the untrimmed
                    ' entry.
                    uuids = OperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                    For Each uuid In uuids
                        If uuid.Length < 36 Then
                            Dim UUIDEncontrado As String = m_OperacionDAO.GetUUIDByNoControl(uuid, m_SeriesBookId)
                            If Not String.IsNullOrEmpty(UUIDEncontrado) Then
                                Dim cfdiRelacionado As New CFDLib.Entities.Cfd33.CfdiRelacionado
                                cfdiRelacionado.UUID = UUIDEncontrado.Trim
                                Cfdi.Add(cfdiRelacionado)
                            Else
                                Throw New Exception("No se encontró una factura con el UUID o folio: " & uuid)
                            End If
                        Else
                            Dim cfdiRelacionado As New CFDLib.Entities.Cfd33.CfdiRelacionado
                            cfdiRelacionado.UUID = uuid.Trim
                            Cfdi.Add(cfdiRelacionado)
                        End If
                    Next

                    comprobanteCFD.CfdiRelacionados.CfdiRelacionado = Cfdi
                End If

            End If

            comprobanteCFD.Emisor = New CFDLib.Entities.Cfd33.Emisor
            ' Issuer RFC and name come from the company record, but the tax regime comes from the
            ' global configuration, not from EmisorInfo.
            comprobanteCFD.Emisor.Rfc = EmisorInfo.Rfc
            comprobanteCFD.Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim()
            If EmisorInfo.RazonSocial IsNot Nothing Then
                comprobanteCFD.Emisor.Nombre = EmisorInfo.RazonSocial
            End If

            comprobanteCFD.Receptor = New CFDLib.Entities.Cfd33.Receptor
            ' Receiver RFC is required because it is trimmed without a null check; name, foreign
            ' residence, foreign tax id and CFDI use are copied only when present.
            comprobanteCFD.Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim
            If OperacionInfo.Receptor.RazonSocial IsNot Nothing Then
                comprobanteCFD.Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim
            End If
            If OperacionInfo.ResidenciaFiscal IsNot Nothing Then
                comprobanteCFD.Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim()
            End If
            If OperacionInfo.NumRegIdTrib IsNot Nothing Then
                comprobanteCFD.Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib
            End If
            If OperacionInfo.UsoCFDI IsNot Nothing Then
                comprobanteCFD.Receptor.UsoCFDI = OperacionInfo.UsoCFDI.Trim()
            End If

            ' Header lists start empty so the line loop can search and append to them; a summary
            ' that receives nothing stays as an empty list.
            comprobanteCFD.Conceptos = New CFDLib.Entities.Cfd33.Conceptos
            comprobanteCFD.Conceptos.Concepto = New List(Of CFDLib.Entities.Cfd33.Concepto)

            comprobanteCFD.Impuestos = New CFDLib.Entities.Cfd33.Impuestos

            comprobanteCFD.Impuestos.Traslados = New CFDLib.Entities.Cfd33.Traslados
            comprobanteCFD.Impuestos.Traslados.Traslado = New List(Of CFDLib.Entities.Cfd33.Traslado)

            comprobanteCFD.Impuestos.Retenciones = New CFDLib.Entities.Cfd33.Retenciones
            comprobanteCFD.Impuestos.Retenciones.Retencion = New List(Of CFDLib.Entities.Cfd33.Retencion)

            ' Running sums of each line's rounded discount and rounded import. They become the
            ' header Descuento and SubTotal, so outside type "T" the header equals the sum of what
            ' the conceptos carry.
            Dim totalConceptosDescuento As Double = 0
            Dim subtotalRounding As Double = 0

            For Each partida As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                ' Excluded lines add nothing: no concepto, no taxes and no share of SubTotal or
                ' Descuento.
                If partida.ExcluirDelCFD Then
                    Continue For
                End If

                Dim nuevoConcepto As New CFDLib.Entities.Cfd33.Concepto()
                With nuevoConcepto
                    ' ClaveProdServ and ClaveUnidad are required; the optional identification and
                    ' unit name are set only when non-null.
                    .ClaveProdServ = partida.ClaveProdServ.Trim
                    If partida.Identificacion IsNot Nothing Then
                        .NoIdentificacion = partida.Identificacion
                    End If
                    .Cantidad = CDbl(partida.Cantidad)
                    .ClaveUnidad = partida.ClaveUnidad.Trim
                    If partida.Unidades IsNot Nothing Then
                        .Unidad = partida.Unidades
                    End If

                    .Descripcion = partida.Descripcion

                    .ValorUnitario = CDbl(partida.ValorUnitario)
                    ' Import is rebuilt as quantity times unit price rather than copied from the
                    ' line, e.g. 3 x 12.5 = 37.5; it is rounded below.
                    .Importe = .Cantidad * .ValorUnitario

                    ' Left at its default unless positive; the currency division below leaves a
                    ' zero discount at zero.
                    If partida.DescuentoImporte > 0 Then
                        .Descuento = partida.DescuentoImporte
                    End If

                    ' For a currency other than MXP/MXN, the unit price, discount and import are
                    ' divided by Paridad; e.g. Paridad 20 turns a 400 unit price into 20 and a
                    ' 1200 import into 60.
                    If String.Compare(OperacionInfo.Moneda, Monedas.MXP, True) <> 0 AndAlso _
                           String.Compare(OperacionInfo.Moneda, Monedas.MXN, True) <> 0 Then
                        .ValorUnitario = .ValorUnitario / OperacionInfo.Paridad
                        .Descuento = .Descuento / OperacionInfo.Paridad
                        .Importe = .Importe / OperacionInfo.Paridad
                    End If

                    ' The discount is rounded half away from zero to NoDecimalesCFD places before
                    ' summing, e.g. 1.125 at 2 places adds 1.13; the concepto's own Descuento
                    ' stays unrounded.
                    totalConceptosDescuento += Round(nuevoConcepto.Descuento, gGeneralConfig.NoDecimalesCFD, MidpointRounding.AwayFromZero)
                    ' The import is rounded the same way and stored back, so subtotalRounding is
                    ' exactly the sum of the imports the conceptos carry.
                    .Importe = Round(.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.AwayFromZero)
                    subtotalRounding += .Importe

                    ' Each concepto gets its own empty traslado and retención lists; the tax
                    ' blocks below append to them and to the header summary in the same step.
                    .Impuestos = New CFDLib.Entities.Cfd33.Impuestos()
                    .Impuestos.Traslados = New CFDLib.Entities.Cfd33.Traslados()
                    .Impuestos.Traslados.Traslado = New List(Of CFDLib.Entities.Cfd33.Traslado)

                    .Impuestos.Retenciones = New CFDLib.Entities.Cfd33.Retenciones()
                    .Impuestos.Retenciones.Retencion = New List(Of CFDLib.Entities.Cfd33.Retencion)
                End With

                ' A separate copy of the line's amounts, so dividing them by Paridad never changes
                ' the partida itself. All tax amounts below are read from this copy, while rates
                ' and percentages are read from partida.
                Dim adapter As CLS_OperacionDetalleInfo = New CLS_OperacionDetalleInfo()
                adapter.Importe = partida.Importe
                adapter.IvaImporte = partida.IvaImporte
                adapter.IepsImporte = partida.IepsImporte
                adapter.IepsRetImporte = partida.IepsRetImporte
                adapter.ISRRetImporte = partida.ISRRetImporte
                adapter.IVARetImporte = partida.IVARetImporte
                adapter.DescuentoImporte = partida.DescuentoImporte

                If String.Compare(OperacionInfo.Moneda, Monedas.MXP, True) <> 0 AndAlso _
                      String.Compare(OperacionInfo.Moneda, Monedas.MXN, True) <> 0 Then
                    adapter.Importe = adapter.Importe / OperacionInfo.Paridad
                    adapter.IvaImporte = adapter.IvaImporte / OperacionInfo.Paridad
                    adapter.IepsImporte = adapter.IepsImporte / OperacionInfo.Paridad
                    adapter.IepsRetImporte = adapter.IepsRetImporte / OperacionInfo.Paridad
                    adapter.ISRRetImporte = adapter.ISRRetImporte / OperacionInfo.Paridad
                    adapter.IVARetImporte = adapter.IVARetImporte / OperacionInfo.Paridad
                    adapter.DescuentoImporte = adapter.DescuentoImporte / OperacionInfo.Paridad
                End If

                'Hashtable:
                'Concatenemos el Ieps% y el Ieps del detalle
                'key       value
                'Ieps%    =  Ieps Concepto

                Dim txt_key_tasaoio As String
                ' Marker values for TipoIEPSTrasladado and TipoIVATrasladado. "Tasa" selects a
                ' rate factor, "IEPS" selects Cuota for IEPS, and "IVANA" selects Exento. "IEPSNA"
                ' suppresses a typed IEPS traslado and counts as a rate factor for IVA.
                Dim txt_key_valorieps As String
                Dim txt_iepsimportedoblado As String
                Dim txt_ivatrslmportedoblado As String
                txt_key_tasaoio = "Tasa"
                txt_key_valorieps = "IEPS"
                txt_iepsimportedoblado = "IEPSNA"
                txt_ivatrslmportedoblado = "IVANA"

                ' Rounded IEPS import of this line, zero when none; the IVA base adds it, so the
                ' IEPS block must run before the IVA block.
                Dim aux_totaliepstrasladado As Double = 0
                ' An IEPS traslado is built when the converted IEPS amount is positive, or when a
                ' type other than "IEPSNA" is given; a typed line with no IEPS amount therefore
                ' gets a traslado whose import is never set.
                If (adapter.IepsImporte > 0) OrElse (Not String.IsNullOrEmpty(partida.TipoIEPSTrasladado) AndAlso partida.TipoIEPSTrasladado <> txt_iepsimportedoblado) Then
                    'Insertamos el ieps del concepto al detalle
                    Dim nuevoTraslado As New CFDLib.Entities.Cfd33.Traslado

                    ' Base is the rounded concept import minus the converted line discount, e.g.
                    ' 100 - 10 = 90; a zero or negative base skips the whole IEPS traslado.
                    nuevoTraslado.Base = nuevoConcepto.Importe - adapter.DescuentoImporte
                    If nuevoTraslado.Base > 0 Then
                        nuevoTraslado.Impuesto = "003"

                        ' Without an explicit type the factor follows the percentage: positive
                        ' gives Tasa, zero gives Cuota.
                        If String.IsNullOrEmpty(partida.TipoIEPSTrasladado) Then
                            nuevoTraslado.TipoFactor = IIf(partida.IepsPorcentaje > 0, "Tasa", "Cuota")
                        Else
                            ' With an explicit type, an unrecognised value leaves TipoFactor
                            ' unset, and the rate then comes from the percentage branch below.
                            If String.Compare(partida.TipoIEPSTrasladado, txt_key_tasaoio, True) = 0 Then
                                nuevoTraslado.TipoFactor = "Tasa"
                            ElseIf String.Compare(partida.TipoIEPSTrasladado, txt_key_valorieps, True) = 0 Then
                                nuevoTraslado.TipoFactor = "Cuota"
                            ElseIf String.Compare(partida.TipoIEPSTrasladado, txt_ivatrslmportedoblado, True) = 0 Then
                                nuevoTraslado.TipoFactor = "Exento"
                            End If
                        End If

                        ' A Cuota rate is derived as amount over base, e.g. IEPS 9 on base 90
                        ' gives 0.1. Any other factor uses the percentage over 100, e.g. 8 gives
                        ' 0.08, or 0 when no percentage is set.
                        If nuevoTraslado.TipoFactor = "Cuota" Then
                            nuevoTraslado.TasaOCuota = adapter.IepsImporte / nuevoTraslado.Base
                        Else
                            nuevoTraslado.TasaOCuota = partida.IepsPorcentaje / 100
                        End If

                        'Se calcula el ieps
                        If adapter.IepsImporte > 0 Then
                            nuevoTraslado.Importe = Round(adapter.IepsImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)
                            aux_totaliepstrasladado = nuevoTraslado.Importe
                        End If

                        ' Added to the header total before the summary lookup, including Exento
                        ' lines that never reach the summary list.
                        comprobanteCFD.Impuestos.TotalImpuestosTraslados += nuevoTraslado.Importe
                        ' The summary keeps one entry per tax code, TipoFactor and TasaOCuota.
                        ' Later lines that share all three only add their Importe.
                        If (From item In comprobanteCFD.Impuestos.Traslados.Traslado Where item.Impuesto = "003" AndAlso item.TipoFactor = nuevoTraslado.TipoFactor AndAlso item.TasaOCuota = nuevoTraslado.TasaOCuota).Count > 0 Then
                            Dim iva_existe As Traslado = (From item In comprobanteCFD.Impuestos.Traslados.Traslado Where item.Impuesto = "003" AndAlso item.TipoFactor = nuevoTraslado.TipoFactor AndAlso item.TasaOCuota = nuevoTraslado.TasaOCuota).First
                            iva_existe.Importe = iva_existe.Importe + nuevoTraslado.Importe
                        Else
                            Dim nuevo_iva As New CFDLib.Entities.Cfd33.Traslado
                            nuevo_iva.Impuesto = "003"
                            nuevo_iva.TipoFactor = nuevoTraslado.TipoFactor
                            nuevo_iva.TasaOCuota = nuevoTraslado.TasaOCuota
                            nuevo_iva.Importe = nuevoTraslado.Importe

                            ' Exento entries are kept on the concepto but never added to the
                            ' summary, so the lookup above never matches one and each Exento line
                            ' takes this branch again.
                            If String.Compare(nuevo_iva.TipoFactor, "Exento", True) <> 0 Then
                                comprobanteCFD.Impuestos.Traslados.Traslado.Add(nuevo_iva)
                            End If
                        End If
                        ' The per-line traslado goes on the concepto whether it was merged into an
                        ' existing summary entry or started a new one.
                        nuevoConcepto.Impuestos.Traslados.Traslado.Add(nuevoTraslado)
                    End If
                End If

                'Manejo del iva 
                If (partida.IvaPorciento > 0) OrElse gGeneralConfig.AppendTaxAlways OrElse (Not String.IsNullOrEmpty(partida.TipoIVATrasladado) AndAlso String.Compare(partida.TipoIVATrasladado, txt_ivatrslmportedoblado, True) = 0) Then
                    Dim nuevoTraslado As New CFDLib.Entities.Cfd33.Traslado

                    ' Defaults, so an entry whose rate or amount is not set below carries zeros.
                    nuevoTraslado.Importe = 0
                    nuevoTraslado.TasaOCuota = 0
                    ' The IVA base includes the IEPS just computed: rounded import plus rounded
                    ' IEPS minus rounded discount, e.g. 100 + 8 - 10 = 98. The branch below then
                    ' sets the final base.
                    nuevoTraslado.Base = Round(nuevoConcepto.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) + Round(aux_totaliepstrasladado, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) - Round(adapter.DescuentoImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                    ' A positive BaseGravada replaces the line import as the starting point of the
                    ' IVA base. It is converted when Moneda is neither MXN nor MXP.
                    If partida.BaseGravada > 0 Then
                        ' E.g. BaseGravada 500 with Paridad 20 becomes 25, giving 25 + IEPS -
                        ' discount. BaseGravada is divided here because, unlike the adapter
                        ' amounts, it has not been converted yet.
                        Dim importe_basegravada As Decimal = partida.BaseGravada
                        If String.Compare(OperacionInfo.Moneda, Monedas.MXP, True) <> 0 AndAlso _
                              String.Compare(OperacionInfo.Moneda, Monedas.MXN, True) <> 0 Then
                            importe_basegravada /= OperacionInfo.Paridad
                        End If
                        nuevoTraslado.Base = Round(importe_basegravada, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) + Round(aux_totaliepstrasladado, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) - Round(adapter.DescuentoImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)
                    Else
                        nuevoTraslado.Base = Round(nuevoConcepto.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) + Round(aux_totaliepstrasladado, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven) - Round(adapter.DescuentoImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)
                    End If

                    ' A non-positive base skips the IVA traslado, so a fully discounted line gets
                    ' no IVA entry.
                    If nuevoTraslado.Base > 0 Then
                        nuevoTraslado.Impuesto = "002"
                        ' An empty type, "Tasa" and "IEPSNA" all give a Tasa factor, and "IVANA"
                        ' gives Exento; any other type, such as "IEPS", leaves TipoFactor unset.
                        If String.IsNullOrEmpty(partida.TipoIVATrasladado) OrElse String.Compare(partida.TipoIVATrasladado, txt_key_tasaoio, True) = 0 OrElse String.Compare(partida.TipoIVATrasladado, txt_iepsimportedoblado, True) = 0 Then
                            nuevoTraslado.TipoFactor = "Tasa"
                        ElseIf String.Compare(partida.TipoIVATrasladado, txt_ivatrslmportedoblado, True) = 0 Then
                            nuevoTraslado.TipoFactor = "Exento"
                        End If

                        ' The rate is taken from the percentage only for an empty or "Tasa" type,
                        ' e.g. 16 gives 0.16. An "IEPSNA" line keeps rate 0 even with a positive
                        ' percentage.
                        If partida.IvaPorciento > 0 AndAlso (String.IsNullOrEmpty(partida.TipoIVATrasladado) OrElse String.Compare(partida.TipoIVATrasladado, txt_key_tasaoio, True) = 0) Then
                            nuevoTraslado.TasaOCuota = partida.IvaPorciento / 100
                        End If

                        ' The import comes from the line's converted IVA amount, rounded half to
                        ' even, not from base times rate; the cent adjustment near the end may
                        ' move it by 0.01.
                        If adapter.IvaImporte > 0 Then
                            nuevoTraslado.Importe = Round(adapter.IvaImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)
                        End If

                        'Si ya existe en el arreglo traslados el iva: lo sumamos
                        comprobanteCFD.Impuestos.TotalImpuestosTraslados += nuevoTraslado.Importe
                        ' As with IEPS, the summary keeps one IVA entry per TipoFactor and
                        ' rate, and later lines that share both add their Importe.
                        If (From item In comprobanteCFD.Impuestos.Traslados.Traslado Where item.Impuesto = "002" AndAlso item.TipoFactor = nuevoTraslado.TipoFactor AndAlso item.TasaOCuota = nuevoTraslado.TasaOCuota).Count > 0 Then
                            Dim iva_existe As Traslado = (From item In comprobanteCFD.Impuestos.Traslados.Traslado Where item.Impuesto = "002" AndAlso item.TipoFactor = nuevoTraslado.TipoFactor AndAlso item.TasaOCuota = nuevoTraslado.TasaOCuota).First
                            iva_existe.Importe = iva_existe.Importe + nuevoTraslado.Importe
                        Else
                            Dim nuevo_iva As New CFDLib.Entities.Cfd33.Traslado
                            nuevo_iva.Impuesto = "002"
                            nuevo_iva.TipoFactor = nuevoTraslado.TipoFactor
                            nuevo_iva.TasaOCuota = nuevoTraslado.TasaOCuota
                            nuevo_iva.Importe = nuevoTraslado.Importe
                            ' As with IEPS, an Exento IVA stays on the concepto only.
                            If String.Compare(nuevo_iva.TipoFactor, "Exento", True) <> 0 Then
                                comprobanteCFD.Impuestos.Traslados.Traslado.Add(nuevo_iva)
                            End If
                        End If
                        nuevoConcepto.Impuestos.Traslados.Traslado.Add(nuevoTraslado)
                    End If
                End If

                'Anexamos su Retenciones
                'ISRRET
                If partida.ISRRetPorcentaje > 0 Then
                    Dim nuevaRetencion As New CFDLib.Entities.Cfd33.Retencion

                    nuevaRetencion.Base = adapter.Importe - adapter.DescuentoImporte
                    nuevaRetencion.Impuesto = "001"
                    nuevaRetencion.TipoFactor = "Tasa"
                    nuevaRetencion.TasaOCuota = partida.ISRRetPorcentaje / 100
                    nuevaRetencion.Importe = Round(adapter.ISRRetImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                    'Si ya existe en el arreglo retenciones el isr: lo sumamos
                    comprobanteCFD.Impuestos.TotalImpuestosRetenidos += nuevaRetencion.Importe
                    ' Unlike traslados, the retención summary is grouped by tax code alone. The
                    ' first ISR line fixes Base, TipoFactor and rate, and later ISR lines at any
                    ' rate only add their Importe.
                    If (From item In comprobanteCFD.Impuestos.Retenciones.Retencion Where item.Impuesto = "001").Count > 0 Then
                        Dim retencion_existe As Retencion = (From item In comprobanteCFD.Impuestos.Retenciones.Retencion Where item.Impuesto = "001").First
                        retencion_existe.Importe = retencion_existe.Importe + nuevaRetencion.Importe
                    Else
                        Dim nueva_retencion As New CFDLib.Entities.Cfd33.Retencion
                        ' The summary entry's Base is this first line's base only; later lines do
                        ' not increase it.
                        nueva_retencion.Base = adapter.Importe - adapter.DescuentoImporte
                        nueva_retencion.Impuesto = "001"
                        nueva_retencion.TipoFactor = "Tasa"
                        nueva_retencion.TasaOCuota = partida.ISRRetPorcentaje / 100
                        nueva_retencion.Importe = nuevaRetencion.Importe
                        comprobanteCFD.Impuestos.Retenciones.Retencion.Add(nueva_retencion)
                    End If
                    nuevoConcepto.Impuestos.Retenciones.Retencion.Add(nuevaRetencion)
                End If


                'Anexamos su Retenciones
                'IVA RET
                If partida.IVARetPorcentaje > 0 Then
                    Dim nuevaRetencion As New CFDLib.Entities.Cfd33.Retencion

                    nuevaRetencion.Base = adapter.Importe - adapter.DescuentoImporte
                    nuevaRetencion.Impuesto = "002"
                    nuevaRetencion.TipoFactor = "Tasa"
                    nuevaRetencion.TasaOCuota = partida.IVARetPorcentaje / 100
                    nuevaRetencion.Importe = Round(adapter.IVARetImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                    'Si ya existe en el arreglo retenciones el iva: lo sumamos
                    comprobanteCFD.Impuestos.TotalImpuestosRetenidos += nuevaRetencion.Importe
                    If (From item In comprobanteCFD.Impuestos.Retenciones.Retencion Where item.Impuesto = "002").Count > 0 Then
                        Dim retencion_existe As Retencion = (From item In comprobanteCFD.Impuestos.Retenciones.Retencion Where item.Impuesto = "002").First
                        retencion_existe.Importe = retencion_existe.Importe + nuevaRetencion.Importe
                    Else
                        Dim nueva_retencion As New CFDLib.Entities.Cfd33.Retencion
                        nueva_retencion.Base = adapter.Importe - adapter.DescuentoImporte
                        nueva_retencion.Impuesto = "002"
                        nueva_retencion.TipoFactor = "Tasa"
                        nueva_retencion.TasaOCuota = partida.IVARetPorcentaje / 100
                        nueva_retencion.Importe = nuevaRetencion.Importe
                        comprobanteCFD.Impuestos.Retenciones.Retencion.Add(nueva_retencion)
                    End If
                    nuevoConcepto.Impuestos.Retenciones.Retencion.Add(nuevaRetencion)
                End If


                'Anexamos su Retenciones
                'IEPSRET
                If adapter.IepsRetImporte > 0 Then
                    Dim nuevaRetencion As New CFDLib.Entities.Cfd33.Retencion

                    nuevaRetencion.Base = adapter.Importe - adapter.DescuentoImporte
                    nuevaRetencion.Impuesto = "003"
                    ' IIf returns Object, which is converted to the String TipoFactor on
                    ' assignment.
                    nuevaRetencion.TipoFactor = IIf(partida.IepsRetPorcentaje > 0, "Tasa", "Cuota")
                    nuevaRetencion.TasaOCuota = partida.IepsRetPorcentaje / 100
                    nuevaRetencion.Importe = Round(adapter.IepsRetImporte, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                    'Si ya existe en el arreglo retenciones el ieps: lo sumamos
                    comprobanteCFD.Impuestos.TotalImpuestosRetenidos += nuevaRetencion.Importe
                    If (From item In comprobanteCFD.Impuestos.Retenciones.Retencion Where item.Impuesto = "003").Count > 0 Then
                        Dim retencion_existe As Retencion = (From item In comprobanteCFD.Impuestos.Retenciones.Retencion Where item.Impuesto = "003").First
                        retencion_existe.Importe = retencion_existe.Importe + nuevaRetencion.Importe
                    Else
                        Dim nueva_retencion As New CFDLib.Entities.Cfd33.Retencion
                        nueva_retencion.Base = adapter.Importe - adapter.DescuentoImporte
                        nueva_retencion.Impuesto = "003"
                        nueva_retencion.TipoFactor = IIf(partida.IepsRetPorcentaje > 0, "Tasa", "Cuota")
                        nueva_retencion.TasaOCuota = partida.IepsRetPorcentaje / 100
                        nueva_retencion.Importe = nuevaRetencion.Importe
                        comprobanteCFD.Impuestos.Retenciones.Retencion.Add(nueva_retencion)
                    End If
                    nuevoConcepto.Impuestos.Retenciones.Retencion.Add(nuevaRetencion)
                End If

                ' Pedimento must be non-null because it is trimmed. A non-blank value passes the
                ' pedimento number, date and customs office to InformacionAduanera33.
                If Not String.IsNullOrEmpty(partida.Pedimento.Trim) Then
                    nuevoConcepto.InformacionAduanera = InformacionAduanera33(partida.Pedimento, partida.FhaPedimento, partida.AduanaPedimento)
                End If

                ' CuentaPredial has the same null requirement; the untrimmed value is stored as
                ' the account number.
                If Not String.IsNullOrEmpty(partida.CuentaPredial.Trim) Then
                    nuevoConcepto.CuentaPredial = New CFDLib.Entities.Cfd33.CuentaPredial
                    nuevoConcepto.CuentaPredial.Numero = partida.CuentaPredial
                End If

                ' Only lines with both a positive IEPS percentage and a positive converted IEPS
                ' amount feed the per-rate table; a repeated rate adds to the stored sum.
                If partida.IepsPorcentaje > 0 AndAlso adapter.IepsImporte > 0 Then
                    If relaciones_iepsporciento.Contains(partida.IepsPorcentaje) Then
                        Dim importe_ieps_por_porciento As Decimal = relaciones_iepsporciento(partida.IepsPorcentaje)
                        relaciones_iepsporciento(partida.IepsPorcentaje) = importe_ieps_por_porciento + adapter.IepsImporte
                    Else
                        relaciones_iepsporciento.Add(partida.IepsPorcentaje, adapter.IepsImporte)
                    End If
                End If

                ' The third-party complement is looked up per line by book, operation and line Id.
                ' When one is found it goes into the concepto's ComplementoConcepto, which is
                ' created only if absent.
                Dim complemento_pagotercero = GetComplementoPagoTercero(OperacionInfo.BookId, OperacionInfo.Id, partida.Id)
                If complemento_pagotercero IsNot Nothing Then
                    If nuevoConcepto.ComplementoConcepto Is Nothing Then
                        nuevoConcepto.ComplementoConcepto = New CFDLib.Entities.Cfd33.ComplementoConcepto
                    End If
                    nuevoConcepto.ComplementoConcepto.PorCuentadeTerceros = complemento_pagotercero
                End If

                ' Added only after all its taxes are attached. The concept list index conteo used
                ' later therefore maps to the non-excluded lines in Detail order.
                comprobanteCFD.Conceptos.Concepto.Add(nuevoConcepto)
            Next

            ' Holds the rounded ISH amount; the total formulas below add it alongside the other
            ' local traslados.
            Dim total_impuestos_locales_retenidos = 0.0
            ' ISH needs both a positive amount and a positive percentage. This is the first
            ' local-tax block, so it assigns new complement containers and sets TotaldeTraslados,
            ' which the later blocks add to.
            If OperacionInfo.ISHImporte > 0 AndAlso OperacionInfo.ISHPorciento > 0 Then
                comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento

                comprobanteCFD.Complemento.ImpuestosLocales = New CFDLib.Entities.ImpuestosLocalesEntity

                Dim traslado_local As New CFDLib.Entities.TrasladoLocalEntity With {.ImpLocTrasladado = "ISH", .TasadeTraslado = CDbl(OperacionInfo.ISHPorciento), .Importe = CDbl(OperacionInfo.ISHImporte)}
                ' Local-tax amounts are divided by Paridad for a foreign currency and then rounded
                ' half to even, while the rate is stored as given; e.g. ISH 60 with Paridad 20
                ' becomes 3.
                If String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXN, True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXP, True) <> 0 Then
                    traslado_local.Importe = traslado_local.Importe / CDbl(OperacionInfo.Paridad)
                End If
                traslado_local.Importe = Round(traslado_local.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                comprobanteCFD.Complemento.ImpuestosLocales.TrasladosLocales.Add(traslado_local)
                comprobanteCFD.Complemento.ImpuestosLocales.TotaldeTraslados = traslado_local.Importe
                total_impuestos_locales_retenidos = traslado_local.Importe
            End If

            Dim total_impuestos_locales_trasladados_amb = 0.0
            ' The environmental tax follows the same rule and reuses any containers the ISH block
            ' made.
            If OperacionInfo.ImpSanAmbientalImporte > 0 AndAlso OperacionInfo.ImpSanAmbientalPorciento > 0 Then
                If comprobanteCFD.Complemento Is Nothing Then
                    comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                If comprobanteCFD.Complemento.ImpuestosLocales Is Nothing Then
                    comprobanteCFD.Complemento.ImpuestosLocales = New CFDLib.Entities.ImpuestosLocalesEntity
                End If

                Dim traslado_local_amb As New CFDLib.Entities.TrasladoLocalEntity With {.ImpLocTrasladado = "IMPSANAMB", .TasadeTraslado = CDbl(OperacionInfo.ImpSanAmbientalPorciento), .Importe = CDbl(OperacionInfo.ImpSanAmbientalImporte)}
                If String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXN, True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXP, True) <> 0 Then
                    traslado_local_amb.Importe = traslado_local_amb.Importe / CDbl(OperacionInfo.Paridad)
                End If
                traslado_local_amb.Importe = Round(traslado_local_amb.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                comprobanteCFD.Complemento.ImpuestosLocales.TrasladosLocales.Add(traslado_local_amb)
                comprobanteCFD.Complemento.ImpuestosLocales.TotaldeTraslados += traslado_local_amb.Importe
                total_impuestos_locales_trasladados_amb = traslado_local_amb.Importe
            End If

            Dim total_impuestos_locales_retenidos_bajo_norma = 0.0
            ' A local retention only needs a positive amount. Its total is assigned rather than
            ' added, since no other block writes retentions, and the total formulas subtract it.
            If OperacionInfo.ImpLocRetenidoImporte > 0 Then
                If comprobanteCFD.Complemento Is Nothing Then
                    comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                If comprobanteCFD.Complemento.ImpuestosLocales Is Nothing Then
                    comprobanteCFD.Complemento.ImpuestosLocales = New CFDLib.Entities.ImpuestosLocalesEntity
                End If

                Dim retencion_local_bajo_norma As New CFDLib.Entities.RetencionLocalEntity With {.ImpLocRetenido = OperacionInfo.ImpLocRetenidoDescripcion, .TasadeRetencion = CDbl(OperacionInfo.ImpLocRetenidoTasa), .Importe = CDbl(OperacionInfo.ImpLocRetenidoImporte)}

                If String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXN, True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXP, True) <> 0 Then
                    retencion_local_bajo_norma.Importe = retencion_local_bajo_norma.Importe / CDbl(OperacionInfo.Paridad)
                End If

                retencion_local_bajo_norma.Importe = Round(retencion_local_bajo_norma.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                comprobanteCFD.Complemento.ImpuestosLocales.RetencionesLocales.Add(retencion_local_bajo_norma)
                comprobanteCFD.Complemento.ImpuestosLocales.TotaldeRetenciones = retencion_local_bajo_norma.Importe
                total_impuestos_locales_retenidos_bajo_norma = retencion_local_bajo_norma.Importe
            End If

            Dim total_impuestos_locales_trasladados = 0.0
            ' A named local traslado needs a positive amount and a non-empty description, which
            ' becomes the tax name.
            If OperacionInfo.ImpLocTrasladoImporte > 0 AndAlso Not String.IsNullOrEmpty(OperacionInfo.ImpLocTrasladoDescripcion) Then
                If comprobanteCFD.Complemento Is Nothing Then
                    comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                If comprobanteCFD.Complemento.ImpuestosLocales Is Nothing Then
                    comprobanteCFD.Complemento.ImpuestosLocales = New CFDLib.Entities.ImpuestosLocalesEntity
                End If

                Dim traslado_local_bajo_norma As New CFDLib.Entities.TrasladoLocalEntity With {.ImpLocTrasladado = OperacionInfo.ImpLocTrasladoDescripcion, .TasadeTraslado = CDbl(OperacionInfo.ImpLocTrasladoTasa), .Importe = CDbl(OperacionInfo.ImpLocTrasladoImporte)}

                If String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXN, True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXP, True) <> 0 Then
                    traslado_local_bajo_norma.Importe = traslado_local_bajo_norma.Importe / CDbl(OperacionInfo.Paridad)
                End If

                traslado_local_bajo_norma.Importe = Round(traslado_local_bajo_norma.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                comprobanteCFD.Complemento.ImpuestosLocales.TrasladosLocales.Add(traslado_local_bajo_norma)
                comprobanteCFD.Complemento.ImpuestosLocales.TotaldeTraslados += traslado_local_bajo_norma.Importe
                total_impuestos_locales_trasladados = traslado_local_bajo_norma.Importe
            End If

            Dim total_impuestos_locales_by_NAID = 0.0
            If Not String.IsNullOrEmpty(OperacionInfo.ImpuestosLocales) Then
                Dim impuestos_locales = OperacionInfo.ImpuestosLocales.Split(";")
                If impuestos_locales IsNot Nothing Then
                    For Each item In impuestos_locales
                        Dim propiedades = item.Split("&")
                        Dim descripcion_impuesto As String = propiedades(0)
                        Dim porciento_impuesto As String = propiedades(1)
                        Dim importe_impuesto As String = propiedades(2)

                        If Not String.IsNullOrEmpty(descripcion_impuesto) AndAlso Convert.ToDouble(porciento_impuesto) > 0 AndAlso
                           Convert.ToDouble(importe_impuesto) > 0 Then

                            If comprobanteCFD.Complemento Is Nothing Then
                                comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                            End If

                            If comprobanteCFD.Complemento.ImpuestosLocales Is Nothing Then
                                comprobanteCFD.Complemento.ImpuestosLocales = New CFDLib.Entities.ImpuestosLocalesEntity
                            End If

                            Dim traslado_local_bajo_norma As New CFDLib.Entities.TrasladoLocalEntity With {.ImpLocTrasladado = descripcion_impuesto, .TasadeTraslado = Convert.ToDouble(porciento_impuesto), .Importe = Convert.ToDouble(importe_impuesto)}

                            If String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXN, True) <> 0 AndAlso String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXP, True) <> 0 Then
                                traslado_local_bajo_norma.Importe = traslado_local_bajo_norma.Importe / CDbl(OperacionInfo.Paridad)
                            End If

                            traslado_local_bajo_norma.Importe = Round(traslado_local_bajo_norma.Importe, gGeneralConfig.NoDecimalesCFD, MidpointRounding.ToEven)

                            comprobanteCFD.Complemento.ImpuestosLocales.TrasladosLocales.Add(traslado_local_bajo_norma)
                            comprobanteCFD.Complemento.ImpuestosLocales.TotaldeTraslados += traslado_local_bajo_norma.Importe
                            ' Summed across all list entries, unlike the single-value local totals
                            ' above.
                            total_impuestos_locales_by_NAID += traslado_local_bajo_norma.Importe
                        End If
                    Next
                End If
            End If

            'Anexamos su Addenda
            comprobanteCFD.ComplementoDetallista = GetComplementoDetallista33(OperacionInfo, AddendaInfo)

            'Anexamos su complemento de servicios parciales
            Dim complemento_serv_parcial = GetComplementoServiciosParciales(OperacionInfo.Id, OperacionInfo.BookId)
            ' Each complement below comes from a helper, and Complemento is created only when the
            ' first one is found. Argument order differs by helper: Id then BookId here, and
            ' BookId then Id for leyendas fiscales.
            If complemento_serv_parcial IsNot Nothing Then
                If comprobanteCFD.Complemento Is Nothing Then
                    comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                comprobanteCFD.Complemento.ServiciosParciales = complemento_serv_parcial
            End If

            'Anexamos su complemento de Comercio Exterior
            Dim complemento_comex_construccion = GetComplementoComercioExterior(OperacionInfo.Id, OperacionInfo.BookId)
            If complemento_comex_construccion IsNot Nothing Then
                If comprobanteCFD.Complemento Is Nothing Then
                    comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                comprobanteCFD.Complemento.ComercioExterior = complemento_comex_construccion
            End If

            'Anexamos su complemento de INE
            Dim complemento_ine_construccion = GetComplementoINE(OperacionInfo.Id, OperacionInfo.BookId)
            If complemento_ine_construccion IsNot Nothing Then
                If comprobanteCFD.Complemento Is Nothing Then
                    comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                comprobanteCFD.Complemento.INEConstruccion = complemento_ine_construccion
            End If

            'Anexamos su complemento de Leyendas Fiscales
            Dim complemento_leyendas_fiscales = GetComplementoLeyendasFiscales(OperacionInfo.BookId, OperacionInfo.Id)
            If complemento_leyendas_fiscales IsNot Nothing Then
                If comprobanteCFD.Complemento Is Nothing Then
                    comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                comprobanteCFD.Complemento.LeyendasFiscales = complemento_leyendas_fiscales
            End If

            'Anexamos su complemento de Notarios Publicos
            Dim complemento_notarios_publicos = GetComplementoNotarios(OperacionInfo.Id)
            ' The notary complement is looked up by operation Id alone.
            If complemento_notarios_publicos IsNot Nothing Then
                If comprobanteCFD.Complemento Is Nothing Then
                    comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                comprobanteCFD.Complemento.NotariosPublicos = complemento_notarios_publicos
            End If

            'Anexamos su Complemento de Bienes Vehiculos Usados
            If OperacionInfo.Id > 0 Then
                Dim complemento_usado As New CLS_VehiculosUsadosDAO With {
                    .ConnectionString = ConnectionString
                }

                Dim vehiculos_Usados As CLS_VehiculoUsadoInfo = complemento_usado.GetComplementoByOperationId(OperacionInfo.BookId, OperacionInfo.Id)
                If vehiculos_Usados IsNot Nothing Then
                    If comprobanteCFD.Complemento Is Nothing Then
                        comprobanteCFD.Complemento = New CFDLib.Entities.Cfd33.Complemento
                    End If
                    comprobanteCFD.Complemento.VehiculoUsado = New CFDLib.Entities.Complementos.VehiculoUsadoEntity

                    comprobanteCFD.Complemento.VehiculoUsado.Version = vehiculos_Usados.Version
                    comprobanteCFD.Complemento.VehiculoUsado.MontoAdquisicion = vehiculos_Usados.MontoAdquisicion
                    comprobanteCFD.Complemento.VehiculoUsado.MontoEnajenacion = vehiculos_Usados.MontoEnajenacion
                    comprobanteCFD.Complemento.VehiculoUsado.ClaveVehicular = vehiculos_Usados.ClaveVehicular
                    comprobanteCFD.Complemento.VehiculoUsado.Marca = vehiculos_Usados.Marca
                    comprobanteCFD.Complemento.VehiculoUsado.Tipo = vehiculos_Usados.Tipo
                    comprobanteCFD.Complemento.VehiculoUsado.Modelo = vehiculos_Usados.Modelo
                    comprobanteCFD.Complemento.VehiculoUsado.NumeroMotor = vehiculos_Usados.NumeroMotor
                    comprobanteCFD.Complemento.VehiculoUsado.NumeroSerie = vehiculos_Usados.NumeroSerie
                    comprobanteCFD.Complemento.VehiculoUsado.NIV = vehiculos_Usados.NIV
                    comprobanteCFD.Complemento.VehiculoUsado.Valor = vehiculos_Usados.Valor
                    comprobanteCFD.Complemento.VehiculoUsado.AduanaNumero = vehiculos_Usados.AduanaNumero
                    comprobanteCFD.Complemento.VehiculoUsado.AduanaFecha = vehiculos_Usados.AduanaFecha
                    comprobanteCFD.Complemento.VehiculoUsado.Aduana = vehiculos_Usados.Aduana
                End If
            End If

            ' Header SubTotal and Descuento are replaced by the sums of rounded concept values,
            ' dropping the operation's own header amounts; Descuento becomes 0 when no line had a
            ' discount.
            comprobanteCFD.SubTotal = CDec(subtotalRounding)
            comprobanteCFD.Descuento = CDec(totalConceptosDescuento)

            'Si la Moneda de la operación no esta en pesos se divide la factura entre el tipo de cambio
            If String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXN, True) <> 0 AndAlso
                   String.Compare(OperacionInfo.Moneda.Trim(), Monedas.MXP, True) <> 0 Then
                comprobanteCFD.Total = comprobanteCFD.Total / OperacionInfo.Paridad
            End If

            ' The target total: the declared total rounded half to even to cents.
            Dim prueba As Double = CDbl(Round(comprobanteCFD.Total, 2, MidpointRounding.ToEven))

            ' Total rebuilt from its parts and rounded to cents: SubTotal - Descuento + traslados
            ' - retenciones, plus the ISH, environmental, named and list-based local traslados,
            ' minus the local retention. E.g. 100 - 0 + 16 - 0 = 116.
            Dim total_temporal = Round(CDbl(comprobanteCFD.SubTotal - comprobanteCFD.Descuento + comprobanteCFD.Impuestos.TotalImpuestosTraslados - comprobanteCFD.Impuestos.TotalImpuestosRetenidos) + total_impuestos_locales_retenidos - total_impuestos_locales_retenidos_bajo_norma + total_impuestos_locales_trasladados + total_impuestos_locales_trasladados_amb + total_impuestos_locales_by_NAID, 2, MidpointRounding.ToEven)
            ' The cents by which the computed total is short of (positive) or over (negative) the
            ' target; e.g. target 116.00 and parts 115.98 give 0.02.
            Dim diferencia As Double = Round(prueba - total_temporal, 2, MidpointRounding.ToEven)

            ' One cent per step, signed like the difference; a zero difference takes -0.01, for
            ' which the loop below makes no passes.
            Dim diezCentavo As Double
            If diferencia > 0 Then
                diezCentavo = 0.01
            Else
                diezCentavo = -0.01
            End If
            'Circular SAT 003/2015
            Dim conteo = 0
            ' The adjustment is best effort: any exception, such as indexing past the last
            ' concepto, is absorbed by the empty Catch, and the Finally still reconciles Total.
            Try

                ' Each pass targets concepto conteo and tries to move its IVA by one cent; with
                ' diferencia 0.02 the counter takes 0 and 0.01, giving two passes. Each rejected
                ' IVA and each non-IVA traslado steps limite back one cent, so another concepto
                ' gets a try. A concepto with no traslados uses up a pass without changing
                ' anything.
                For limite As Double = 0 To diferencia - diezCentavo Step diezCentavo
                    If comprobanteCFD.Conceptos.Concepto(conteo).Impuestos.Traslados.Traslado.Count > 0 Then

                        For Each traslado_temp In comprobanteCFD.Conceptos.Concepto(conteo).Impuestos.Traslados.Traslado
                            If traslado_temp.Impuesto = "002" Then
                                ' The candidate IVA amount is the current import plus or minus one
                                ' cent, rounded to cents.
                                Dim efectivaBase As Double = CDbl(traslado_temp.Base)
                                Dim efectivaImporte As Double = Round(CDbl(traslado_temp.Importe) + diezCentavo, 2, MidpointRounding.ToEven)
                                ' Half of one unit at NoDecimalesCFD places, e.g. 0.005 for 2
                                ' places; limiteInferior is that value minus 1e-12, for the upper
                                ' side.
                                Dim Round23 As Double = (((Math.Pow(10, (gGeneralConfig.NoDecimalesCFD * (-1)))) / 2))
                                Dim limiteInferior As Double = (Round23) - (1 / 10 ^ 12)

                                Dim limSu As Double = 0
                                Dim limInf As Double = 0

                                ' The IVA range the base allows when it is off by up to half a
                                ' unit either way. With base 100.00 and rate 0.16, limSu is 99.995
                                ' x 0.16 = 15.9992 and limInf is just under 100.005 x 0.16 =
                                ' 16.0008. Despite the names, limSu is the lower bound.
                                limSu = (((efectivaBase - Round23) * CDbl(traslado_temp.TasaOCuota)))
                                limInf = ((efectivaBase + limiteInferior) * CDbl(traslado_temp.TasaOCuota))

                                ' Either IIf branch truncates limSu to hundredths, e.g. 15.9992
                                ' becomes 15.99, which widens the range downward; limInf is then
                                ' passed to CLS_Numeric.RoundToUp with NoDecimalesCFD places.
                                limSu = IIf(m_ErrorLimites = True, (Math.Truncate(limSu * 100) / 100), (Math.Truncate((limSu * Math.Pow(10, 1)) * Math.Pow(10, 1)) / 100))
                                limInf = CDbl(CLS_Numeric.RoundToUp(CDec(limInf), 6, gGeneralConfig.NoDecimalesCFD, MidpointRounding.AwayFromZero))

                                'Si se encuentra dentro del rango, se ajusta
                                If (efectivaImporte >= limSu And efectivaImporte <= limInf) Then
                                    ' Only the concepto's IVA import changes; its Base and rate
                                    ' stay as built.
                                    traslado_temp.Importe = CDec(efectivaImporte)

                                    ' The summary list holds at most one "002" Tasa entry per rate,
                                    ' so this loop adds the cent once, and only to the Tasa entry
                                    ' with this line's positive rate. The header total and that
                                    ' entry move together with the concept's IVA.
                                    comprobanteCFD.Impuestos.TotalImpuestosTraslados += diezCentavo
                                    For Each t As Traslado In comprobanteCFD.Impuestos.Traslados.Traslado
                                        If t.Impuesto = "002" AndAlso t.TipoFactor = "Tasa" AndAlso t.TasaOCuota > 0 AndAlso t.TasaOCuota = traslado_temp.TasaOCuota Then
                                            t.Importe += diezCentavo
                                        End If
                                    Next


                                Else
                                    'Si no esta dentro del rango, se regresa a su valor original.
                                    limite -= diezCentavo
                                End If


                            Else
                                ' Traslados other than IVA, such as IEPS, also step the counter
                                ' back, once for each such entry on the concepto.
                                limite -= diezCentavo
                            End If
                        Next

                    End If
                    ' Moves to the next concepto on every pass, whether or not a cent was placed.
                    conteo = conteo + 1
                Next

                ' Total is rebuilt from the adjusted parts without rounding, so it matches
                ' SubTotal, Descuento, the tax totals and the local taxes exactly.
                comprobanteCFD.Total = CDbl(comprobanteCFD.SubTotal - comprobanteCFD.Descuento + comprobanteCFD.Impuestos.TotalImpuestosTraslados - comprobanteCFD.Impuestos.TotalImpuestosRetenidos) + total_impuestos_locales_retenidos - total_impuestos_locales_retenidos_bajo_norma + total_impuestos_locales_trasladados + total_impuestos_locales_trasladados_amb + total_impuestos_locales_by_NAID
            Catch
            Finally
                ' Runs after success and after a swallowed exception. If the stored Total, rounded
                ' to cents, still differs from the parts, Total is set to the unrounded parts
                ' formula. After a complete pass it already matches, so this mainly covers an
                ' interrupted adjustment.
                Dim total_comprobante As Double = CDbl(Round(comprobanteCFD.Total, 2, MidpointRounding.ToEven))
                total_temporal = Round(CDbl(comprobanteCFD.SubTotal - comprobanteCFD.Descuento + comprobanteCFD.Impuestos.TotalImpuestosTraslados - comprobanteCFD.Impuestos.TotalImpuestosRetenidos) + total_impuestos_locales_retenidos - total_impuestos_locales_retenidos_bajo_norma + total_impuestos_locales_trasladados + total_impuestos_locales_trasladados_amb + total_impuestos_locales_by_NAID, 2, MidpointRounding.ToEven)
                diferencia = Round(total_comprobante - total_temporal, 2, MidpointRounding.ToEven)
                If diferencia <> 0 Then
                    comprobanteCFD.Total = CDbl(comprobanteCFD.SubTotal - comprobanteCFD.Descuento + comprobanteCFD.Impuestos.TotalImpuestosTraslados - comprobanteCFD.Impuestos.TotalImpuestosRetenidos) + total_impuestos_locales_retenidos - total_impuestos_locales_retenidos_bajo_norma + total_impuestos_locales_trasladados + total_impuestos_locales_trasladados_amb + total_impuestos_locales_by_NAID
                End If
            End Try

            ' A transfer-type voucher carries no money: SubTotal, Descuento and Total are zeroed
            ' after all the calculations, while the concept and tax lists stay as built.
            If comprobanteCFD.TipoDeComprobante = "T" Then
                comprobanteCFD.SubTotal = 0
                comprobanteCFD.Descuento = 0
                comprobanteCFD.Total = 0
            End If
        Catch ex As Exception
            ' Every failure, including the validation throws above, is reported with this prefix;
            ' only ex.Message is carried into the new exception.
            Dim aux_message As String = String.Format("Se produjo un error al tratar de timbrar la factura. {0}", ex.Message)
            Console.WriteLine(aux_message)
            Throw New Exception(aux_message)
        End Try

        ' Reached only when no exception escaped, so the caller never receives a partly built
        ' Comprobante.
        Return comprobanteCFD
    End Function


#End Region

End Class
