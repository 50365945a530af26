' Fills in-memory tables, called books, with the rows of one invoice read from its XML: the
' header, the voucher, its lines, its transferred and withheld taxes, its payments with their
' documents and taxes, and its foreign trade data with goods and descriptions. Each book is found
' in BooksList by its Identificador, and its DataContent table supplies the columns through
' NewRow. Keys come from running counters kept outside this method. Each child row points at its
' parent by reading the parent's counter minus 1 after that counter has advanced. The method runs
' once per invoice, returns an empty string or the exception message, and advances IdMaestra and
' IdComprobante on both paths.
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace Data
Partial Public Class CLS_gMaestraDAL

    ''' <summary>
    ''' Se Ingresa la informacion necesaria para los Libros
    ''' 
    ''' </summary>
    ''' <param name="MaestraInfo">Objeto que contiene la informacion general del XML</param>
    ''' <param name="ComprobanteInfo">Objeto que contiene la informacion de los productos del XML</param>
    ''' <param name="ImpuestosTrasladados">Listado de los impuestos trasladados del XML</param>
    ''' <param name="ImpuestosRetenidos">Listado de los impuestos retenidos del XML</param>
    Public Function BuildDataBooksG(ByVal MaestraInfo As Entity.CLS_gMaestraInfo,
                                    ByVal ComprobanteInfo As Entity.CLS_gComprobanteInfo,
                                    ByVal ImpuestosTrasladados As List(Of Entity.CLS_gTrasladosInfo),
                                    ByVal ImpuestosRetenidos As List(Of Entity.CLS_gRetencionesInfo),
                                    ByVal Pagos As List(Of EntityObjects.Complementos.CLS_Pago),
                                    ByVal ComercioExterior As List(Of Entity.CLS_ComercioExteriorInfo)) As String
        ' Everything runs inside one Try. A failure ends in the Catch and comes back as the
        ' returned message instead of an exception: a book missing from BooksList, a column name
        ' the table lacks, a value the column type cannot take, or a payment date Convert cannot
        ' parse.
        Try
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor
            MaestraInfo.Serie = MaestraInfo.Serie
            MaestraInfo.Folio = MaestraInfo.Folio
            MaestraInfo.Informacion = MaestraInfo.Informacion
            MaestraInfo.AcuseCancelado = MaestraInfo.AcuseCancelado
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago
            ' Only the first payment feeds the header. Its date and amount overwrite
            ' MaestraInfo.FechaPago and MontoPago before the mercancia row is built, so later
            ' lines see the payment values. With no payments these fields keep what the caller
            ' set.
            If Not Pagos Is Nothing AndAlso Pagos.Count > 0 Then
                ' Convert.ToDateTime parses the text with the current culture. Text it cannot
                ' parse throws FormatException, and the call returns that message before any row
                ' has been added.
                MaestraInfo.FechaPago = Convert.ToDateTime(Pagos(0).FechaPago)
                ' An empty or Nothing Monto yields 0. Any other text must parse as Decimal or the
                ' call stops in the Catch; for example, a Monto of "1500" gives MontoPago 1500.
                MaestraInfo.MontoPago = If(Not String.IsNullOrEmpty(Pagos(0).Monto), Convert.ToDecimal(Pagos(0).Monto), 0)
            End If
            'llenar los valores necesarios del datarow para los libros
            Dim dr As DataRow = Nothing
            ' Mes holds the whole payment date as yyyy-MM-dd text, not a month number. It is
            ' computed even when no payment date exists, and it is used only for the FechaPago
            ' column further down.
            Dim Mes As String = MaestraInfo.FechaPago.ToString("yyyy-MM-dd")
            BooksList.Find(Function(x) x.Identificador = "mercancia")
            ' NewRow returns a detached row with the columns of the book's table; the row joins
            ' the table only at Rows.Add. If no book has this Identificador, Find returns Nothing
            ' and the NullReferenceException ends in the Catch.
            dr = BooksList.Find(Function(x) x.Identificador = "mercancia").DataContent.NewRow() 'obtengo la estructura de las columnas de la tabla
            'aqui lleno las columnas correspondientes al libro Mercancia
            dr("MercanciaId") = 0
            ' FechaCreacion is stored as date-only text. Date.Now is read again for every row, so
            ' rows of one call made across midnight can carry different dates.
            dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
            dr("Usuario") = gUsuario.Iniciales
            ' Expired, System and Update take the same 0, 0 and 1 on every new row in this method,
            ' except the detail rows, which set only Update.
            dr("Expired") = 0
            dr("System") = 0
            dr("Update") = 1
            ' IdMaestra is the key of the invoice being built. The comprobante, tax, payment and
            ' foreign trade rows all copy it, and that is how they tie back to this row until the
            ' counter advances at the end.
            dr("MaestraId") = IdMaestra
            dr("uuid") = MaestraInfo.UUID
            dr("FechaHoraTimbrado") = MaestraInfo.FechaTimbrado.ToString("yyyy-MM-dd")
            dr("FechaHoraEmision") = MaestraInfo.FechaFacturacion.ToString("yyyy-MM-dd")
            ' Text fields go through sqlEscape and then StringLimit with a length chosen per
            ' column: 100 here, 300 for the RFCs, 500 for names and currency. A change to a
            ' column's size is mirrored only by the number passed on its own line.
            dr("Serie") = StringLimit(MaestraInfo.Serie, 100, String.Empty)
            dr("Folio") = StringLimit(MaestraInfo.Folio, 100, String.Empty)
            dr("Origen") = StringLimit(sqlEscape(MaestraInfo.Origen), 100, String.Empty)
            dr("TipoComprobante") = sqlEscape(MaestraInfo.TipoComprobante)
            dr("AgrupacionId") = MaestraInfo.AgrupacionId
            dr("RFCEmisor") = StringLimit(sqlEscape(MaestraInfo.RFCEmisor), 300, String.Empty)
            ' Line feeds in the company name become spaces before escaping, so the stored name
            ' stays on one line. A Nothing RazonSocialEmisor would raise at Replace and end in the
            ' Catch.
            dr("RazonSocialEmisor") = StringLimit(sqlEscape(MaestraInfo.RazonSocialEmisor.Replace(ChrW(10), Chr(32))), 500, String.Empty)
            dr("RFCReceptor") = StringLimit(sqlEscape(MaestraInfo.RFCReceptor), 300, String.Empty)
            dr("RazonSocialReceptor") = StringLimit(sqlEscape(MaestraInfo.RazonSocialReceptor.Replace(ChrW(10), Chr(32))), 500, String.Empty)
            dr("Subtotal") = MaestraInfo.Subtotal
            dr("Descuento") = MaestraInfo.Descuento
            dr("Iva") = MaestraInfo.Iva
            dr("ISHPorcentaje") = MaestraInfo.ISHPorcentaje
            dr("ISHImporte") = MaestraInfo.ISHImporte
            dr("Total") = MaestraInfo.Total
            dr("Moneda") = StringLimit(sqlEscape(MaestraInfo.Moneda), 500, String.Empty)
            dr("TipoCambio") = MaestraInfo.TipoDeCambio
            dr("Año") = MaestraInfo.Año
            ' The Mes column takes MaestraInfo.Mes, not the local Mes variable. That variable
            ' holds the payment date text.
            dr("Mes") = MaestraInfo.Mes
            dr("ClaveNomina") = StringLimit(sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)), 300, String.Empty)
            dr("TipoNomina") = StringLimit(sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)), 300, String.Empty)
            dr("PeriodicidadPago") = StringLimit(sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)), 300, String.Empty)
            ' A Date that was never set has Year 1 (Date.MinValue). This test therefore leaves
            ' FechaPago unassigned when neither the caller nor a payment supplied a date, and the
            ' row keeps the column's default.
            If MaestraInfo.FechaPago.Year > 1 Then
                dr("FechaPago") = Mes
            End If
            ' Booleans are stored as the text SI or NO; IsValid and CanceladoContabilizado below
            ' follow the same rule.
            dr("Cancelado") = If(MaestraInfo.Cancelado, "SI", "NO")
            dr("Informacion") = sqlEscape(MaestraInfo.Informacion)
            dr("IsValid") = If(MaestraInfo.IsValid, "SI", "NO")
            ' Each single quote in the XML becomes the literal text #apos before sqlEscape runs.
            ' Whatever reads this column back sees #apos in place of quotes unless it reverses the
            ' swap.
            dr("XML") = sqlEscape(MaestraInfo.XML.Replace("'", "#apos"))
            dr("PdfId") = MaestraInfo.IdPDF
            dr("CanceladoContabilizado") = If(MaestraInfo.CanceladoContabilizado, "SI", "NO")
            ' A Nothing AcuseCancelado is replaced with an empty string so the Replace on the next
            ' line does not throw. The empty string is also written back into the caller's
            ' MaestraInfo.
            If MaestraInfo.AcuseCancelado Is Nothing Then MaestraInfo.AcuseCancelado = ""
            dr("AcuseCancelado") = sqlEscape(MaestraInfo.AcuseCancelado.Replace("'", "#apos"))
            dr("VersionCFDI") = MaestraInfo.VersionCFDI
            dr("FormaDePago") = StringLimit(sqlEscape(MaestraInfo.FormaDePago), 50, String.Empty)
            dr("MetodoDePago") = StringLimit(sqlEscape(MaestraInfo.MetodoDePago), 50, String.Empty)
            ' MontoPago is the first payment's amount when payments were given; otherwise it is
            ' whatever MaestraInfo already held.
            dr("MontoPago") = MaestraInfo.MontoPago
            dr("Observaciones1") = MaestraInfo.Observaciones1
            dr("Observaciones2") = MaestraInfo.Observaciones2
            dr("Observaciones3") = MaestraInfo.Observaciones3
            dr("Observaciones4") = MaestraInfo.Observaciones4
            dr("Observaciones5") = MaestraInfo.Observaciones5
            'Inserto el registro en el libro Mercancia
            BooksList.Find(Function(x) x.Identificador = "mercancia").DataContent.Rows.Add(dr)

            BooksList.Find(Function(x) x.Identificador = "comprobante")
            ' The comprobante row records both counters: IdComprobante as its own value, and
            ' IdMaestra to point at the mercancia row added above.
            dr = BooksList.Find(Function(x) x.Identificador = "comprobante").DataContent.NewRow()
            'aqui lleno las columnas correspondientes al libro comprobante
            dr("ComprobanteId") = 0
            dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
            dr("Usuario") = gUsuario.Iniciales
            dr("Expired") = 0
            dr("System") = 0
            dr("Update") = 1
            dr("IdComprobante") = IdComprobante
            dr("MaestraId") = IdMaestra
            dr("UUID") = sqlEscape(ComprobanteInfo.UUID)
            dr("Serie") = StringLimit(sqlEscape(ComprobanteInfo.Serie), 255, String.Empty)
            dr("Folio") = StringLimit(sqlEscape(ComprobanteInfo.Folio), 255, String.Empty)
            ' FechaTimbrado goes in as its own value, not formatted as yyyy-MM-dd text as it is in
            ' the mercancia row.
            dr("FechaHoraTimbrado") = ComprobanteInfo.FechaTimbrado
            dr("EmisorRFC") = StringLimit(sqlEscape(ComprobanteInfo.EmisorRFC), 500, String.Empty)
            dr("EmisorRazonSocial") = StringLimit(sqlEscape(ComprobanteInfo.EmisorRazonSocial), 500, String.Empty)
            dr("EmisorCalle") = StringLimit(sqlEscape(ComprobanteInfo.EmisorCalle), 500, String.Empty)
            dr("EmisorCodigoPostal") = StringLimit(sqlEscape(ComprobanteInfo.EmisorCodigoPostal), 300, String.Empty)
            dr("EmisorColonia") = StringLimit(sqlEscape(ComprobanteInfo.EmisorColonia), 500, String.Empty)
            dr("EmisorEstado") = StringLimit(sqlEscape(ComprobanteInfo.EmisorEstado), 500, String.Empty)
            dr("EmisorMunicipio") = StringLimit(sqlEscape(ComprobanteInfo.EmisorMunicipio), 500, String.Empty)
            dr("EmisorNoExterior") = StringLimit(sqlEscape(ComprobanteInfo.EmisorNoExterior), 500, String.Empty)
            dr("EmisorPais") = StringLimit(sqlEscape(ComprobanteInfo.EmisorPais), 500, String.Empty)
            dr("ReceptorRFC") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorRFC), 500, String.Empty)
            dr("ReceptorRazonSocial") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorRazonSocial), 500, String.Empty)
            dr("ReceptorCalle") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorCalle), 500, String.Empty)
            dr("ReceptorCodigoPostal") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorCodigoPostal), 500, String.Empty)
            dr("ReceptorColonia") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorColonia), 500, String.Empty)
            dr("ReceptorEstado") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorEstado), 500, String.Empty)
            dr("ReceptorMunicipio") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorMunicipio), 500, String.Empty)
            dr("ReceptorNoExterior") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorNoExterior), 500, String.Empty)
            dr("ReceptorPais") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorPais), 500, String.Empty)
            dr("Subtotal") = ComprobanteInfo.Subtotal
            dr("Descuento") = ComprobanteInfo.Descuento
            dr("Iva") = ComprobanteInfo.Iva
            dr("Total") = ComprobanteInfo.Total
            dr("FormaDePago") = StringLimit(sqlEscape(ComprobanteInfo.FormaDePago), 500, String.Empty)
            dr("Confirmacion") = StringLimit(sqlEscape(ComprobanteInfo.Confirmacion), 255, String.Empty)
            dr("CfdiRelacionadoTipoRelacion") = StringLimit(sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), 255, String.Empty)
            ' CfdiRelacionadoUUID gets the largest limit in this method, 4000, which leaves room
            ' for a text longer than the other columns allow.
            dr("CfdiRelacionadoUUID") = StringLimit(sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID), 4000, String.Empty)
            dr("ReceptorResidenciafiscal") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), 255, String.Empty)
            dr("ReceptorNumregidtrib") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), 255, String.Empty)
            dr("ReceptorUsoCFDI") = StringLimit(sqlEscape(ComprobanteInfo.ReceptorUsoCFDI), 255, String.Empty)
            ' SelloCFD and SelloSAT are escaped but not passed to StringLimit, so their whole text
            ' reaches the row.
            dr("SelloCFD") = sqlEscape(ComprobanteInfo.SelloCFD)
            dr("SelloSAT") = sqlEscape(ComprobanteInfo.SelloSAT)
            dr("NoCertificadoSAT") = StringLimit(sqlEscape(ComprobanteInfo.NoCertificadoSAT), 500, String.Empty)
            dr("CantidadConLetra") = StringLimit(sqlEscape(ComprobanteInfo.CantidadConLetra), 500, String.Empty)
            dr("CondicionesDePago") = StringLimit(sqlEscape(ComprobanteInfo.CondicionesDePago), 255, String.Empty)
            BooksList.Find(Function(x) x.Identificador = "comprobante").DataContent.Rows.Add(dr) 'inserto el registro.


            ' Detail rows are written only when Detalle has items; a Nothing or empty list writes
            ' no detail rows.
            If Not ComprobanteInfo.Detalle Is Nothing AndAlso ComprobanteInfo.Detalle.Count > 0 Then
                For Each CDetalle In ComprobanteInfo.Detalle
                    'obtenemos la estructura de la tabla
                    dr = BooksList.Find(Function(x) x.Identificador = "comprobante_detalle").DataContent.NewRow
                    'Debido a que estoy obteniendo los valores de las facturas, aqui se pone el id de la factura y no el identificador de la tabla otComprobante
                    dr("IdComprobante") = IdComprobante
                    ' Each detail row points at its invoice through IdComprobante, so all lines of
                    ' one invoice share that value. ComprobanteDetalleId is set to 0 on every line
                    ' because this method keeps no detail counter.
                    dr("ComprobanteDetalleId") = 0
                    dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                    dr("Usuario") = gUsuario.Iniciales
                    ' Detail rows set Update but not Expired or System, unlike the other books
                    ' filled here.
                    dr("Update") = 1
                    dr("Cantidad") = CDetalle.Cantidad
                    dr("Descripcion") = StringLimit(sqlEscape(CDetalle.Descripcion), 500, String.Empty)
                    dr("Importe") = CDetalle.Importe
                    dr("NoIdentificacion") = StringLimit(sqlEscape(CDetalle.NoIdentificacion), 500, String.Empty)
                    dr("Unidad") = StringLimit(sqlEscape(CDetalle.Unidad), 500, String.Empty)
                    dr("ValorUnitario") = CDetalle.valorUnitario
                    ' A Nothing ClaveProdServ or ClaveUnidad becomes an empty string before
                    ' sqlEscape, so the line still stores a value for these columns.
                    dr("ClaveProdServ") = StringLimit(sqlEscape(If(CDetalle.ClaveProdServ Is Nothing, String.Empty, CDetalle.ClaveProdServ)), 500, String.Empty)
                    dr("ClaveUnidad") = StringLimit(sqlEscape(If(CDetalle.ClaveUnidad Is Nothing, String.Empty, CDetalle.ClaveUnidad)), 500, String.Empty)
                    dr("Descuento") = CDetalle.DescuentoC
                    dr("Tras_Base") = CDetalle.Tras_Base
                    dr("Tras_Impuesto") = StringLimit(sqlEscape(CDetalle.Tras_Impuesto), 500, String.Empty)
                    dr("Tras_TipoFactor") = StringLimit(sqlEscape(CDetalle.Tras_TipoFactor), 500, String.Empty)
                    ' The line's transferred and withheld tax figures are flat columns of this
                    ' same row, not child rows in another book.
                    dr("Tras_TasaoCuota") = CDetalle.Tras_TasaoCuota
                    dr("Tras_Importe") = CDetalle.Tras_Importe
                    dr("Ret_Base") = CDetalle.Ret_Base
                    dr("Ret_Impuesto") = StringLimit(sqlEscape(CDetalle.Ret_Impuesto), 500, String.Empty)
                    dr("Ret_TipoFactor") = StringLimit(sqlEscape(CDetalle.Ret_TipoFactor), 500, String.Empty)
                    dr("Ret_TasaoCuota") = CDetalle.Ret_TasaoCuota
                    dr("Ret_Importe") = CDetalle.Ret_Importe

                    'Inserto el registro al libro del detalle
                    BooksList.Find(Function(x) x.Identificador = "comprobante_detalle").DataContent.Rows.Add(dr)
                Next
            End If


            ' Each transferred tax takes the next IdImpuestoTras value as its own id and stores
            ' the invoice key IdMaestra in ComprobanteImpuestoTrasladoId.
            If Not ImpuestosTrasladados Is Nothing AndAlso ImpuestosTrasladados.Count > 0 Then
                'Almaceno los impuestos trasladados que se obtuvieron
                For Each iTraslados In ImpuestosTrasladados
                    dr = BooksList.Find(Function(x) x.Identificador = "comprobante_impuesto_traslado").DataContent.NewRow 'obtengo la estructura de la tabla
                    dr("IdComprobanteImpuestoTraslado") = IdImpuestoTras
                    dr("ComprobanteImpuestoTrasladoId") = IdMaestra
                    dr("MercanciaId") = 0
                    dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                    dr("Usuario") = gUsuario.Iniciales
                    dr("Expired") = 0
                    dr("System") = 0
                    dr("Update") = 1
                    dr("Impuesto") = StringLimit(sqlEscape(iTraslados.impuesto), 250, String.Empty)
                    dr("Tasa") = iTraslados.tasa
                    dr("Importe") = iTraslados.importe
                    'Inserto el registro al libro de impuestos trasladados
                    BooksList.Find(Function(x) x.Identificador = "comprobante_impuesto_traslado").DataContent.Rows.Add(dr)
                    ' The counter advances after each row. Three taxes starting at IdImpuestoTras
                    ' 10 get 10, 11 and 12, and the counter is left at 13 for the next invoice.
                    IdImpuestoTras += 1
                Next
            End If

            'Almaceno los impuestos retenidos que se obtuvieron
            If Not ImpuestosRetenidos Is Nothing AndAlso ImpuestosRetenidos.Count > 0 Then
                ' The loop variable is named iTraslados but walks the withheld taxes. These rows
                ' have no Tasa column, only Impuesto and Importe.
                For Each iTraslados In ImpuestosRetenidos
                    dr = BooksList.Find(Function(x) x.Identificador = "comprobante_impuesto_retenido").DataContent.NewRow 'obtengo la estructura de la tabla
                    dr("IdComprobanteImpuestoRetenido") = IdImpuestoRet
                    dr("ComprobanteImpuestoRetenidoId") = IdMaestra
                    dr("MercanciaId") = 0
                    dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                    dr("Usuario") = gUsuario.Iniciales
                    dr("Expired") = 0
                    dr("System") = 0
                    dr("Update") = 1
                    dr("Impuesto") = StringLimit(sqlEscape(iTraslados.impuesto), 250, String.Empty)
                    dr("Importe") = iTraslados.importe
                    'Inserto el registro al libro de impuestos retenidos
                    BooksList.Find(Function(x) x.Identificador = "comprobante_impuesto_retenido").DataContent.Rows.Add(dr)
                    ' IdImpuestoRet advances once per withheld tax and is not reset in this
                    ' method, so ids keep growing across invoices.
                    IdImpuestoRet += 1
                Next
            End If
            ' Each payment gets a row keyed by IdPago, with ComprobanteId set to IdMaestra. Its
            ' related documents and its taxes follow as child rows.
            If Not Pagos Is Nothing AndAlso Pagos.Count > 0 Then
                For Each Pago In Pagos
                    dr = BooksList.Find(Function(x) x.Identificador = "pago").DataContent.NewRow 'obtengo la estructura de la tabla
                    dr("PagoId") = IdPago
                    dr("ComprobanteId") = IdMaestra
                    dr("MercanciaId") = 0
                    dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                    dr("Usuario") = gUsuario.Iniciales
                    dr("Expired") = 0
                    dr("System") = 0
                    dr("Update") = 1
                    dr("CadPago") = sqlEscape(Pago.CadPago)
                    dr("CertPago") = StringLimit(sqlEscape(Pago.CertPago), 500, String.Empty)
                    dr("CtaBeneficiario") = StringLimit(sqlEscape(Pago.CtaBeneficiario), 50, String.Empty)
                    dr("CtaOrdenante") = StringLimit(sqlEscape(Pago.CtaOrdenante), 50, String.Empty)
                    dr("FechaPago") = sqlEscape(Pago.FechaPago)
                    dr("FormaDePagoP") = StringLimit(sqlEscape(Pago.FormaDePagoP), 50, String.Empty)
                    dr("MonedaP") = StringLimit(sqlEscape(Pago.MonedaP), 50, String.Empty)
                    ' Payment amounts and rates are kept as escaped text passed to StringLimit
                    ' with 50, not parsed as numbers, unlike MontoPago in the header.
                    dr("Monto") = StringLimit(sqlEscape(Pago.Monto), 50, String.Empty)
                    dr("NomBancoOrdExt") = StringLimit(sqlEscape(Pago.NomBancoOrdExt), 300, String.Empty)
                    dr("NumOperacion") = StringLimit(sqlEscape(Pago.NumOperacion), 100, String.Empty)
                    dr("RFC") = StringLimit(sqlEscape(Pago.RFC), 50, String.Empty)
                    dr("RfcEmisorCtaBen") = StringLimit(sqlEscape(Pago.RfcEmisorCtaBen), 50, String.Empty)
                    dr("RfcEmisorCtaOrd") = StringLimit(sqlEscape(Pago.RfcEmisorCtaOrd), 50, String.Empty)
                    dr("SelloPago") = StringLimit(sqlEscape(Pago.SelloPago), 500, String.Empty)
                    dr("TipoCadPago") = StringLimit(sqlEscape(Pago.TipoCadPago), 50, String.Empty)
                    dr("TipoCambioP") = StringLimit(sqlEscape(Pago.TipoCambioP), 50, String.Empty)
                    BooksList.Find(Function(x) x.Identificador = "pago").DataContent.Rows.Add(dr)
                    ' IdPago moves on right after the payment row is added, so the child rows
                    ' below point at their parent with IdPago - 1. A payment written with IdPago 5
                    ' leaves the counter at 6, and its documents and taxes store PagoId 5.
                    IdPago += 1
                    'Insertamos los documentos relacionados
                    For Each DoctoRelacionado In Pago.Documentos
                        dr = BooksList.Find(Function(x) x.Identificador = "pago_docto").DataContent.NewRow 'obtengo la estructura de la tabla
                        dr("PagoDoctoId") = IdPagoDocto
                        dr("PagoId") = IdPago - 1
                        dr("MercanciaId") = 0
                        dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                        dr("Usuario") = gUsuario.Iniciales
                        dr("Expired") = 0
                        dr("System") = 0
                        dr("Update") = 1
                        dr("Folio") = StringLimit(sqlEscape(DoctoRelacionado.Folio), 50, String.Empty)
                        dr("IdDocumento") = StringLimit(sqlEscape(DoctoRelacionado.IdDocumento), 50, String.Empty)
                        dr("ImpPagado") = StringLimit(sqlEscape(DoctoRelacionado.ImpPagado), 50, String.Empty)
                        dr("ImpSaldoAnt") = StringLimit(sqlEscape(DoctoRelacionado.ImpSaldoAnt), 50, String.Empty)
                        dr("ImpSaldoInsoluto") = StringLimit(sqlEscape(DoctoRelacionado.ImpSaldoInsoluto), 50, String.Empty)
                        dr("MetodoDePagoDR") = StringLimit(sqlEscape(DoctoRelacionado.MetodoDePagoDR), 50, String.Empty)
                        dr("MonedaDR") = StringLimit(sqlEscape(DoctoRelacionado.MonedaDR), 50, String.Empty)
                        dr("NumParcialidad") = StringLimit(sqlEscape(DoctoRelacionado.NumParcialidad), 50, String.Empty)
                        dr("Serie") = StringLimit(sqlEscape(DoctoRelacionado.Serie), 50, String.Empty)
                        dr("TipoCambioDR") = StringLimit(sqlEscape(DoctoRelacionado.TipoCambioDR), 50, String.Empty)
                        BooksList.Find(Function(x) x.Identificador = "pago_docto").DataContent.Rows.Add(dr)
                        IdPagoDocto += 1
                    Next
                    ' Taxes are optional: a payment whose Impuestos is Nothing gets no
                    ' pago_impuesto, retention or transfer rows.
                    If Not Pago.Impuestos Is Nothing Then
                        For Each Imp In Pago.Impuestos
                            dr = BooksList.Find(Function(x) x.Identificador = "pago_impuesto").DataContent.NewRow 'obtengo la estructura de la tabla
                            dr("PagoImpuestoId") = IdPagoImpuesto
                            dr("PagoId") = IdPago - 1
                            dr("MercanciaId") = 0
                            dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                            dr("Usuario") = gUsuario.Iniciales
                            dr("Expired") = 0
                            dr("System") = 0
                            dr("Update") = 1
                            dr("TotalImpuestosRetenidos") = sqlEscape(Imp.TotalImpuestosRetenidos)
                            dr("TotalImpuestosTrasladados") = sqlEscape(Imp.TotalImpuestosTrasladados)
                            BooksList.Find(Function(x) x.Identificador = "pago_impuesto").DataContent.Rows.Add(dr)
                            ' The same pattern repeats one level down. After IdPagoImpuesto
                            ' advances, the retention and transfer rows refer to their
                            ' pago_impuesto row as IdPagoImpuesto - 1.
                            IdPagoImpuesto += 1
                            For Each Ret In Imp.Retenciones
                                dr = BooksList.Find(Function(x) x.Identificador = "pago_impuesto_retencion").DataContent.NewRow 'obtengo la estructura de la tabla
                                dr("PagoImpuestoRetencionId") = IdPagoRet
                                dr("PagoImpuestoId") = IdPagoImpuesto - 1
                                dr("MercanciaId") = 0
                                dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                                dr("Usuario") = gUsuario.Iniciales
                                dr("Expired") = 0
                                dr("System") = 0
                                dr("Update") = 1
                                ' Payment tax amounts and names are kept as escaped text without a
                                ' StringLimit call.
                                dr("Importe") = sqlEscape(Ret.Importe)
                                dr("Impuesto") = sqlEscape(Ret.Impuesto)
                                BooksList.Find(Function(x) x.Identificador = "pago_impuesto_retencion").DataContent.Rows.Add(dr)
                                IdPagoRet += 1
                            Next
                            For Each Trs In Imp.Traslados
                                dr = BooksList.Find(Function(x) x.Identificador = "pago_impuesto_traslado").DataContent.NewRow 'obtengo la estructura de la tabla
                                dr("PagoImpuestoTrasladoId") = IdPagoTras
                                dr("PagoImpuestoId") = IdPagoImpuesto - 1
                                dr("MercanciaId") = 0
                                dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                                dr("Usuario") = gUsuario.Iniciales
                                dr("Expired") = 0
                                dr("System") = 0
                                dr("Update") = 1
                                dr("Importe") = sqlEscape(Trs.Importe)
                                dr("Impuesto") = sqlEscape(Trs.Impuesto)
                                dr("TasaOCuota") = sqlEscape(Trs.TasaOCuota)
                                dr("TipoFactor") = sqlEscape(Trs.TipoFactor)
                                BooksList.Find(Function(x) x.Identificador = "pago_impuesto_traslado").DataContent.Rows.Add(dr)
                                IdPagoTras += 1
                            Next
                        Next
                    End If
                Next
            End If
            ' Foreign trade data forms a three-level chain. Complement rows are keyed by
            ' IdComercioExterior and tied to IdMaestra, goods rows by IdComercioExteriorMercancia,
            ' and description rows by IdMercanciaDescripcionEspecifica; each child uses its parent
            ' counter minus 1.
            If Not ComercioExterior Is Nothing AndAlso ComercioExterior.Count > 0 Then
                For Each CE In ComercioExterior
                    dr = BooksList.Find(Function(x) x.Identificador = "comercio_exterior").DataContent.NewRow 'obtengo la estructura de la tabla
                    dr("ComercioExteriorId") = IdComercioExterior
                    dr("ComprobanteId") = IdMaestra
                    dr("MercanciaId") = 0
                    dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                    dr("Usuario") = gUsuario.Iniciales
                    dr("Expired") = 0
                    dr("System") = 0
                    dr("Update") = 1
                    dr("Version") = sqlEscape(CE.Version)
                    dr("TipoOperacion") = sqlEscape(CE.TipoOperacion)
                    dr("ClaveDePedimento") = sqlEscape(CE.ClaveDePedimento)
                    dr("NumCertificadoOrigen") = sqlEscape(CE.NumCertificadoOrigen)
                    dr("NumeroExportadorConfiable") = sqlEscape(CE.NumeroExportadorConfiable)
                    dr("Incoterm") = sqlEscape(CE.Incoterm)
                    dr("MotivoTraslado") = sqlEscape(CE.MotivoTraslado)
                    ' If with two operands returns CertificadoOrigen when it has a value and 0
                    ' when it is Nothing; Subdivision follows the same rule.
                    dr("CertificadoOrigen") = If(CE.CertificadoOrigen, 0)
                    dr("Subdivision") = If(CE.Subdivision, 0)
                    dr("TipoCambioUSD") = If(CE.TipoCambioUSD <> 0, CE.TipoCambioUSD, 0)
                    dr("TotalUSD") = If(CE.TotalUSD <> 0, CE.TotalUSD, 0)
                    dr("Observaciones") = sqlEscape(CE.Observaciones)
                    ' Propietario, Emisor, Receptor, Destinatario and their Domicilio objects are
                    ' read without Nothing checks. A complement lacking any of them raises here
                    ' and ends in the Catch.
                    dr("ClaveTaxIDPropietario") = sqlEscape(CE.Propietario.NumRegIdTrib)
                    dr("ResidenciaFiscalPropietario") = sqlEscape(CE.Propietario.ResidenciaFiscal)
                    dr("CurpEmisor") = sqlEscape(CE.Emisor.Curp)
                    dr("CalleEmisor") = sqlEscape(CE.Emisor.Domicilio.Calle)
                    dr("NumeroExteriorEmisor") = sqlEscape(CE.Emisor.Domicilio.NumeroExterior)
                    dr("NumeroInteriorEmisor") = sqlEscape(CE.Emisor.Domicilio.NumeroInterior)
                    dr("ColoniaEmisor") = sqlEscape(CE.Emisor.Domicilio.Colonia)
                    dr("LocalidadEmisor") = sqlEscape(CE.Emisor.Domicilio.Localidad)
                    dr("ReferenciaEmisor") = sqlEscape(CE.Emisor.Domicilio.Referencia)
                    dr("MunicipioEmisor") = sqlEscape(CE.Emisor.Domicilio.Municipio)
                    dr("EstadoEmisor") = sqlEscape(CE.Emisor.Domicilio.Estado)
                    dr("PaisEmisor") = sqlEscape(CE.Emisor.Domicilio.Pais)
                    dr("CPEmisor") = sqlEscape(CE.Emisor.Domicilio.CodigoPostal)
                    dr("CurpReceptor") = sqlEscape(CE.Receptor.Curp)
                    dr("ClaveTaxIDReceptor") = sqlEscape(CE.Receptor.NumRegIdTrib)
                    dr("CalleReceptor") = sqlEscape(CE.Receptor.Domicilio.Calle)
                    dr("NumeroExteriorReceptor") = sqlEscape(CE.Receptor.Domicilio.NumeroExterior)
                    dr("NumeroInteriorReceptor") = sqlEscape(CE.Receptor.Domicilio.NumeroInterior)
                    dr("ColoniaReceptor") = sqlEscape(CE.Receptor.Domicilio.Colonia)
                    dr("LocalidadReceptor") = sqlEscape(CE.Receptor.Domicilio.Localidad)
                    dr("ReferenciaReceptor") = sqlEscape(CE.Receptor.Domicilio.Referencia)
                    dr("MunicipioReceptor") = sqlEscape(CE.Receptor.Domicilio.Municipio)
                    dr("EstadoReceptor") = sqlEscape(CE.Receptor.Domicilio.Estado)
                    dr("PaisReceptor") = sqlEscape(CE.Receptor.Domicilio.Pais)
                    dr("CPReceptor") = sqlEscape(CE.Receptor.Domicilio.CodigoPostal)
                    dr("CurpDestinatario") = sqlEscape(CE.Destinatario.Curp)
                    dr("ClaveTaxIDDestinatario") = sqlEscape(CE.Destinatario.NumRegIdTrib)
                    dr("RfcDestinatario") = sqlEscape(CE.Destinatario.Rfc)
                    dr("NombreDestinatario") = sqlEscape(CE.Destinatario.Nombre)
                    dr("CalleDestinatario") = sqlEscape(CE.Destinatario.Domicilio.Calle)
                    dr("NumeroExteriorDestinatario") = sqlEscape(CE.Destinatario.Domicilio.NumeroExterior)
                    dr("NumeroInteriorDestinatario") = sqlEscape(CE.Destinatario.Domicilio.NumeroInterior)
                    dr("ColoniaDestinatario") = sqlEscape(CE.Destinatario.Domicilio.Colonia)
                    dr("LocalidadDestinatario") = sqlEscape(CE.Destinatario.Domicilio.Localidad)
                    dr("ReferenciaDestinatario") = sqlEscape(CE.Destinatario.Domicilio.Referencia)
                    dr("MunicipioDestinatario") = sqlEscape(CE.Destinatario.Domicilio.Municipio)
                    dr("EstadoDestinatario") = sqlEscape(CE.Destinatario.Domicilio.Estado)
                    dr("PaisDestinatario") = sqlEscape(CE.Destinatario.Domicilio.Pais)
                    dr("CPDestinatario") = sqlEscape(CE.Destinatario.Domicilio.CodigoPostal)
                    BooksList.Find(Function(x) x.Identificador = "comercio_exterior").DataContent.Rows.Add(dr)
                    ' IdComercioExterior advances before the goods are written, which is why their
                    ' ComercioExteriorId is IdComercioExterior - 1.
                    IdComercioExterior += 1
                    'Insertamos las mercancias
                    For Each Merc In CE.Mercancias
                        dr = BooksList.Find(Function(x) x.Identificador = "comercio_exterior_mercancia").DataContent.NewRow 'obtengo la estructura de la tabla
                        dr("ComercioExteriorMercanciaId") = IdComercioExteriorMercancia
                        dr("ComercioExteriorId") = IdComercioExterior - 1
                        dr("MercanciaId") = 0
                        dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                        dr("Usuario") = gUsuario.Iniciales
                        dr("Expired") = 0
                        dr("System") = 0
                        dr("Update") = 1
                        dr("NoIdentificacion") = sqlEscape(Merc.NoIdentificacion)
                        dr("FraccionArancelaria") = sqlEscape(Merc.FraccionArancelaria)
                        dr("UnidadAduana") = sqlEscape(Merc.UnidadAduana)
                        ' Customs quantity, unit value and dollar value go in as their own values,
                        ' not as escaped text.
                        dr("CantidadAduana") = Merc.CantidadAduana
                        dr("ValorUnitarioAduana") = Merc.ValorUnitarioAduana
                        dr("ValorDolares") = Merc.ValorDolares
                        BooksList.Find(Function(x) x.Identificador = "comercio_exterior_mercancia").DataContent.Rows.Add(dr)
                        ' Goods written with IdComercioExteriorMercancia 7 leave the counter at 8,
                        ' and each of their specific descriptions stores
                        ' ComercioExteriorMercanciaId 7.
                        IdComercioExteriorMercancia += 1
                        'Insertamos las descripciones especificas
                        For Each DE In Merc.DescripcionesEspecificas
                            ' Descriptions hang from the goods row just added. A goods item whose
                            ' DescripcionesEspecificas is empty adds no rows here.
                            dr = BooksList.Find(Function(x) x.Identificador = "comercio_exterior_mercancia_descripcion").DataContent.NewRow 'obtengo la estructura de la tabla
                            dr("ComercioExteriorMercanciaDescripcionEspecificaId") = IdMercanciaDescripcionEspecifica
                            dr("ComercioExteriorMercanciaId") = IdComercioExteriorMercancia - 1
                            dr("MercanciaId") = 0
                            dr("FechaCreacion") = Date.Now.ToString("yyyy-MM-dd")
                            dr("Usuario") = gUsuario.Iniciales
                            dr("Expired") = 0
                            dr("System") = 0
                            dr("Update") = 1
                            dr("Marca") = sqlEscape(DE.Marca)
                            dr("Modelo") = sqlEscape(DE.Modelo)
                            dr("SubModelo") = sqlEscape(DE.SubModelo)
                            dr("NumeroSerie") = sqlEscape(DE.NumeroSerie)
                            BooksList.Find(Function(x) x.Identificador = "comercio_exterior_mercancia_descripcion").DataContent.Rows.Add(dr)
                            IdMercanciaDescripcionEspecifica += 1
                        Next
                    Next
                Next
            End If
            ' The invoice counters move on after every child row was added, so the next call
            ' starts a new invoice. If an exception is raised earlier, the Catch advances these two.
            ' Rows already added to the books, and any child counters already advanced, keep their
            ' changes.
            IdMaestra += 1
            IdComprobante += 1
            ' The empty string signals success; any other return value is an exception message.
            Return ""
        Catch ex As Exception
            IdMaestra += 1
            IdComprobante += 1
            ' The exception is not rethrown, so its Message is all the caller receives. A row
            ' still being filled when the error struck was never added and is dropped.
            Return ex.Message
        End Try
    End Function

End Class
End Namespace
