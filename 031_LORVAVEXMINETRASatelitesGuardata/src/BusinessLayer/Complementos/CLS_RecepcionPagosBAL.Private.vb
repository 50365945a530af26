' Turns application data into the CFDI library's entity objects. `Convert2Comprobante33` builds a
' payment-type voucher header (`TipoDeComprobante` "P") from an operation and the issuing company.
' It takes the related-CFDI UUIDs, issuer, receiver and a single concept line from that data.
' `ConvertPagotoCFDPago` deep-copies the application's payment tree (payments, related documents,
' tax groups, retentions, transfers) into the library's `RecepcionPagos` classes, rounding
' document amounts to two decimals. `CuentaPago` reads a payment's account through the data
' object.
#Region "Imports"

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports CFDLib.Entities.Cfd33
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
#End Region

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL

#Region "Public Methods"

        ''' <summary>
        ''' A missing `OperacionInfo` is rejected up front. `EmisorInfo` and the receiver are not
        ''' checked, so null references there surface through the `Catch`. `Version` is set only
        ''' when the configured version is 3.3; otherwise the library's default stays. The
        ''' voucher-level `Impuestos` is always set to `Nothing`, and `CfdiRelacionados` is always
        ''' created, even with no relation.
        ''' </summary>
        Public Function Convert2Comprobante33(ByVal OperacionInfo As Facturak.CLS_OperacionInfo, ByVal EmisorInfo As CLS_CompaniaInfo) As Comprobante

            Try

                If OperacionInfo Is Nothing Then Throw New Exception("No recibí un objeto OperacionInfo")

                Dim _Comprobante As New Comprobante

                With _Comprobante
                    Select Case gGeneralConfig.CFDVersion
                        Case CLS_GeneralConfigInfo.eCFDVersion.VERSION_33
                            .Version = "3.3"
                    End Select
                    Dim _Ahora As DateTime = Now
                    ' Rebuilds the current time without milliseconds, so 10:15:30.742 becomes
                    ' 10:15:30.
                    .Fecha = New DateTime(_Ahora.Year, _Ahora.Month, _Ahora.Day, _Ahora.Hour, _Ahora.Minute, _Ahora.Second)
                    .SubTotal = OperacionInfo.Subtotal
                    .Moneda = OperacionInfo.Moneda
                    .Total = OperacionInfo.TotalImporte
                    .TipoDeComprobante = "P"
                    .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim
                    .CfdiRelacionados = New CfdiRelacionados
                    ' Related CFDIs are filled only when both the relation type and the UUID text
                    ' are present; otherwise `CfdiRelacionados` stays empty.
                    If OperacionInfo.TipoRelacionCFDIRelacionado IsNot Nothing AndAlso OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                        .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim
                        If OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then

                            Dim lstUuid As New List(Of CfdiRelacionado)
                            ' The UUID text is split on commas and each part trimmed, so "A, B"
                            ' gives two related entries. Empty parts are kept: a trailing comma
                            ' yields an entry with an empty UUID.
                            Dim uuidList = OperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                            For Each uuid In uuidList
                                lstUuid.Add(New CfdiRelacionado With {.UUID = uuid.Trim})
                            Next
                            .CfdiRelacionados.CfdiRelacionado = lstUuid
                        End If
                    End If
                    .Emisor = New Emisor
                    .Emisor.Rfc = EmisorInfo.Rfc
                    .Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim
                    If EmisorInfo.RazonSocial IsNot Nothing Then .Emisor.Nombre = EmisorInfo.RazonSocial
                    .Receptor = New Receptor
                    .Receptor.Rfc = OperacionInfo.Receptor.RFC.Trim
                    If OperacionInfo.Receptor.RazonSocial IsNot Nothing Then .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim
                    If OperacionInfo.ResidenciaFiscal IsNot Nothing Then .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim
                    If OperacionInfo.NumRegIdTrib IsNot Nothing Then .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib

                    .Receptor.UsoCFDI = OperacionInfo.UsoCFDI
                    .Conceptos = New Conceptos
                    .Conceptos.Concepto = New List(Of Concepto)
                    .Impuestos = Nothing

                    Dim conc As New Concepto

                    With conc
                        ' Only the first detail line becomes a concept. An operation with no
                        ' detail lines throws here, and the `Catch` reports it.
                        .ClaveProdServ = OperacionInfo.Detalle(0).ClaveProdServ
                        .Cantidad = OperacionInfo.Detalle(0).Cantidad
                        .ClaveUnidad = OperacionInfo.Detalle(0).ClaveUnidad
                        .Descripcion = OperacionInfo.Detalle(0).Descripcion
                        .ValorUnitario = OperacionInfo.Detalle(0).ValorUnitario
                        .Importe = OperacionInfo.Detalle(0).Importe
                    End With

                    .Conceptos.Concepto.Add(conc)

                End With

                Return _Comprobante

            Catch ex As Exception
                ' The error is written to the console and rethrown as a plain `Exception` carrying
                ' this prefixed message. The original exception is not attached as an inner
                ' exception.
                Dim ErrorMsg As String = String.Format("CLS_OperacionBAL.Convert2Comprobante33: {0}", ex.Message)
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try

        End Function

        ''' <summary>
        ''' Builds fresh library objects for every level instead of sharing the input's lists. There
        ''' is no `Try` and no null check, so a null `PagoList` or null child list throws a
        ''' `NullReferenceException`. Tax, retention and transfer amounts are copied as they are;
        ''' only document balances and paid amounts are rounded.
        ''' </summary>
        Public Function ConvertPagotoCFDPago(ByVal PagoList As List(Of CLS_Pago)) As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)


            Dim Pagos As New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)


            For Each pag1 As CLS_Pago In PagoList
                Dim pag As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago
                pag.FechaPago = pag1.FechaPago
                pag.FormaDePagoP = pag1.FormaDePagoP
                pag.MonedaP = pag1.MonedaP
                pag.TipoCambioP = pag1.TipoCambioP
                pag.Monto = pag1.Monto
                pag.NumOperacion = pag1.NumOperacion
                pag.RfcEmisorCtaOrd = pag1.RfcEmisorCtaOrd
                pag.NomBancoOrdExt = pag1.NomBancoOrdExt
                pag.CtaOrdenante = pag1.CtaOrdenante
                pag.RfcEmisorCtaBen = pag1.RfcEmisorCtaBen
                pag.CtaBeneficiario = pag1.CtaBeneficiario
                pag.TipoCadPago = pag1.TipoCadPago
                pag.CertPago = pag1.CertPago
                pag.CadPago = pag1.CadPago
                pag.SelloPago = pag1.SelloPago


                pag.Documentos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado)
                For Each doc1 As CLS_DoctoRelacionado In pag1.Documentos
                    Dim doc As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado
                    doc.IdDocumento = doc1.IdDocumento
                    doc.Serie = doc1.Serie
                    doc.Folio = doc1.Folio
                    doc.MonedaDR = doc1.MonedaDR
                    ' The document's exchange rate is copied only when the payment and document
                    ' currencies differ. With payment currency USD and document currency MXN it is
                    ' copied. When both are MXN it stays at the library default.
                    If pag.MonedaP <> doc.MonedaDR Then
                        doc.TipoCambioDR = doc1.TipoCambioDR
                    End If

                    doc.MetodoDePagoDR = doc1.MetodoDePagoDR
                    doc.NumParcialidad = doc1.NumParcialidad

                    Dim TipoCambio As Double = 1
                    If doc1.MonedaDR <> "MXN" Then
                        If Not String.IsNullOrEmpty(pag1.TipoCambioP) Then
                            TipoCambio = pag1.TipoCambioP
                        End If
                    End If

                    ' Amounts go through `CDec` and `Math.Round` with two decimals, which uses
                    ' round-half-to-even. For example, 1234.565 becomes 1234.56 and 1234.575
                    ' becomes 1234.58.
                    doc.ImpSaldoAnt = Math.Round(CDec(doc1.ImpSaldoAnt), 2)
                    doc.ImpPagado = Math.Round(CDec(doc1.ImpPagado), 2)

                    doc.ImpSaldoInsoluto = Math.Round(CDec(doc1.ImpSaldoInsoluto), 2)

                    pag.Documentos.Add(doc)
                Next

                pag.Impuestos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos)
                ' Each tax group gets its own new retention and transfer lists, so the output has
                ' the same shape as the input.
                For Each Impu1 As CLS_Impuestos In pag1.Impuestos
                    Dim impu As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
                    impu.TotalImpuestosRetenidos = Impu1.TotalImpuestosRetenidos
                    impu.TotalImpuestosTrasladados = Impu1.TotalImpuestosTrasladados

                    impu.Retenciones = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion)
                    For Each Ret1 As CLS_Retencion In Impu1.Retenciones
                        Dim Ret As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
                        Ret.Impuesto = Ret1.Impuesto
                        Ret.Importe = Ret1.Importe

                        impu.Retenciones.Add(Ret)
                    Next

                    impu.Traslados = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado)
                    For Each Tras1 As CLS_Traslado In Impu1.Traslados
                        Dim Tras As New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
                        Tras.Impuesto = Tras1.Impuesto
                        Tras.TipoFactor = Tras1.TipoFactor
                        Tras.TasaOCuota = Tras1.TasaOCuota
                        Tras.Importe = Tras1.Importe

                        impu.Traslados.Add(Tras)
                    Next

                    pag.Impuestos.Add(impu)

                Next

                Pagos.Add(pag)

            Next

            Return Pagos

        End Function

        ''' <summary>
        ''' Reads the account stored for a payment. `UpdateCuentaPago` in the Consultas part writes
        ''' the same value.
        ''' </summary>
        Public Function CuentaPago(ByVal Id As Integer) As String
            Return _RecepcionPagosDAO.CuentaPago(Id)
        End Function

#End Region

    End Class

End Namespace
