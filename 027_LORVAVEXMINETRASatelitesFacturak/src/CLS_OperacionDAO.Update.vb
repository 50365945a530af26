' Copies every field of a CLS_OperacionInfo, plus each of its detail lines, into lists of named
' CLS_FieldValues entries and passes them to Functions.UpdateinBook to update one stored record.
' The record is picked by OperacionInfo.BookId and OperacionInfo.Id, and the connection comes from
' ConnectionString. Text values are added without a field type, amounts and flags with
' FieldType.Float, and a few values with Int or DateTime. A handful of columns are sent only when
' their value is present, so an empty value leaves that column out of the update list rather than
' sending a blank. The single method returns the record Id when UpdateinBook reports a count above
' zero and 0 otherwise.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Library
Imports LORVAVEX.MINETRA.CoreFoundation.ConBase

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject
#Region " Methods "

    ''' <summary>
    ''' Reads OperacionInfo and its nested objects directly, so OperacionInfo, TipoComprobante,
    ''' ExpedidoEn, Receptor, Receptor.DomicilioFical, EntregarA, EntregarA.DomicilioFical, Detalle
    ''' and NumeroControl must all be non-null. If any of them is Nothing, a NullReferenceException
    ''' is raised and reaches the caller through the Catch below. Overridable, so a derived DAO can
    ''' replace the whole mapping.
    ''' </summary>
    Public Overridable Function Update(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim Afectado As String = String.Format("customId = [param] AND type = [param2]", "", OperacionInfo.TipoComprobante.TipoCfd.ToString)
            Dim Year As Integer

            ' Pads the invoice year to four digits and the month to two, so year 7 and month 3
            ' give ejercicio = '0007' AND mes = '03', appended after the text built above.
            Afectado = String.Format("{0} AND ejercicio = '{1}' AND mes = '{2}'", Afectado, OperacionInfo.FechaFactura.Year.ToString("0000"), OperacionInfo.FechaFactura.Month.ToString("00"))
            ' The variable named Year holds BookId, not a calendar year, and it is the value
            ' passed as the first argument to UpdateinBook.
            Year = OperacionInfo.BookId
            'Primeros los valores en el 1er nivel
            Dim ValoresBook As New List(Of CLS_FieldValues)


            ' Each header entry pairs a column name with a value, and the column names are passed
            ' exactly as written. The Float, Int or DateTime argument tells the update how to
            ' treat the value; entries without it rely on the CLS_FieldValues default.
            ValoresBook.Add(New CLS_FieldValues("issuedInName", OperacionInfo.ExpedidoEn.Nombre))

            'Datos del receptor
            ValoresBook.Add(New CLS_FieldValues("receiverRfc", OperacionInfo.Receptor.Rfc))
            ' The column names do not always echo the property names: receiverNombre below is
            ' filled from RazonSocial, not from a Nombre property.
            ValoresBook.Add(New CLS_FieldValues("receiverNombreComercial", OperacionInfo.Receptor.NombreComercial))
            ValoresBook.Add(New CLS_FieldValues("receiverNombre", OperacionInfo.Receptor.RazonSocial))
            ' The fiscal address fields all come from Receptor.DomicilioFical, which must be set
            ' even when the address is blank.
            ValoresBook.Add(New CLS_FieldValues("receiverCalle", OperacionInfo.Receptor.DomicilioFical.Calle))
            ValoresBook.Add(New CLS_FieldValues("receiverNumeroExterior", OperacionInfo.Receptor.DomicilioFical.noExterior))
            ValoresBook.Add(New CLS_FieldValues("receiverNumeroInterior", OperacionInfo.Receptor.DomicilioFical.noInterior))
            ValoresBook.Add(New CLS_FieldValues("receiverReferencia", OperacionInfo.Receptor.DomicilioFical.Referencia))
            ValoresBook.Add(New CLS_FieldValues("receiverColonia", OperacionInfo.Receptor.DomicilioFical.Colonia))
            ValoresBook.Add(New CLS_FieldValues("receiverLocalidad", OperacionInfo.Receptor.DomicilioFical.Localidad))
            ValoresBook.Add(New CLS_FieldValues("receiverMunicipio", OperacionInfo.Receptor.DomicilioFical.Municipio))
            ValoresBook.Add(New CLS_FieldValues("receiverEstado", OperacionInfo.Receptor.DomicilioFical.Estado))
            ValoresBook.Add(New CLS_FieldValues("receiverPais", OperacionInfo.Receptor.DomicilioFical.Pais))
            ValoresBook.Add(New CLS_FieldValues("receiverCodigoPostal", OperacionInfo.Receptor.DomicilioFical.CodigoPostal))
            ValoresBook.Add(New CLS_FieldValues("receiverEmail", OperacionInfo.Receptor.Email))

            ValoresBook.Add(New CLS_FieldValues("condicionesPago", OperacionInfo.CondicionesPago))
            ValoresBook.Add(New CLS_FieldValues("metodoPago", OperacionInfo.MetodoPago))
            ValoresBook.Add(New CLS_FieldValues("formaPago", OperacionInfo.FormaPago))
            ValoresBook.Add(New CLS_FieldValues("moneda", OperacionInfo.Moneda))
            ValoresBook.Add(New CLS_FieldValues("paridad", OperacionInfo.Paridad, ModEnums.FieldType.Float))
            ' Convert.ToInt32 turns the rate into a whole number before it is stored as Float. For
            ' a fractional numeric rate it rounds to the nearest integer with ties to even, so
            ' 16.5 gives 16 and 15.5 gives 16.
            ValoresBook.Add(New CLS_FieldValues("tasaIva", Convert.ToInt32(OperacionInfo.TasaIva), ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("numeroOrden", OperacionInfo.NumeroOrden))
            ' Whitespace-only control numbers are treated as missing: "   " trims to "", so the
            ' column is left out of the list. A non-empty value is stored already trimmed.
            ' NumeroControl itself must not be Nothing, or the Trim call throws.
            If Not String.IsNullOrEmpty(OperacionInfo.NumeroControl.Trim()) Then
                ValoresBook.Add(New CLS_FieldValues("NumeroControl", OperacionInfo.NumeroControl.Trim))
            End If

            ' Remission number and discount reason go as text. The discount percentage and amount
            ' follow as Float.
            ValoresBook.Add(New CLS_FieldValues("numeroRemision", OperacionInfo.NumeroRemision))
            ValoresBook.Add(New CLS_FieldValues("motivoDescuento", OperacionInfo.MotivoDescuento))
            ValoresBook.Add(New CLS_FieldValues("descuentoPorciento", OperacionInfo.DescuentoPorciento, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("descuentoImporte", OperacionInfo.DescuentoImporte, ModEnums.FieldType.Float))

            ' Subtotal, total amount and total IVA are sent as given; nothing here recomputes or
            ' checks that they add up.
            ValoresBook.Add(New CLS_FieldValues("subtotal", OperacionInfo.Subtotal, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("totalImporte", OperacionInfo.TotalImporte, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("totalIva", OperacionInfo.TotalIva, ModEnums.FieldType.Float))

            ' Issuing-place address comes from ExpedidoEn, the same object that supplied
            ' issuedInName at the top of the list.
            ValoresBook.Add(New CLS_FieldValues("issuedInCalle", OperacionInfo.ExpedidoEn.Calle))
            ValoresBook.Add(New CLS_FieldValues("issuedInNumeroExterior", OperacionInfo.ExpedidoEn.NoExterior))
            ValoresBook.Add(New CLS_FieldValues("issuedInNumeroInterior", OperacionInfo.ExpedidoEn.NoInterior))
            ValoresBook.Add(New CLS_FieldValues("issuedInReferencia", OperacionInfo.ExpedidoEn.Referencia))
            ValoresBook.Add(New CLS_FieldValues("issuedInColonia", OperacionInfo.ExpedidoEn.Colonia))
            ValoresBook.Add(New CLS_FieldValues("issuedInLocalidad", OperacionInfo.ExpedidoEn.Localidad))
            ValoresBook.Add(New CLS_FieldValues("issuedInMunicipio", OperacionInfo.ExpedidoEn.Municipio))
            ValoresBook.Add(New CLS_FieldValues("issuedInEstado", OperacionInfo.ExpedidoEn.Estado))
            ValoresBook.Add(New CLS_FieldValues("issuedInPais", OperacionInfo.ExpedidoEn.Pais))
            ValoresBook.Add(New CLS_FieldValues("issuedInCodigoPostal", OperacionInfo.ExpedidoEn.CodigoPostal))
            ValoresBook.Add(New CLS_FieldValues("issuedInLugarExpedicion", OperacionInfo.ExpedidoEn.LugarExpedicion))

            ' Ten free-text observation columns are always sent, even when empty.
            ValoresBook.Add(New CLS_FieldValues("observaciones1", OperacionInfo.Observaciones1))
            ValoresBook.Add(New CLS_FieldValues("observaciones2", OperacionInfo.Observaciones2))
            ValoresBook.Add(New CLS_FieldValues("observaciones3", OperacionInfo.Observaciones3))
            ValoresBook.Add(New CLS_FieldValues("observaciones4", OperacionInfo.Observaciones4))
            ValoresBook.Add(New CLS_FieldValues("observaciones5", OperacionInfo.Observaciones5))
            ValoresBook.Add(New CLS_FieldValues("observaciones6", OperacionInfo.Observaciones6))
            ValoresBook.Add(New CLS_FieldValues("observaciones7", OperacionInfo.Observaciones7))
            ValoresBook.Add(New CLS_FieldValues("observaciones8", OperacionInfo.Observaciones8))
            ValoresBook.Add(New CLS_FieldValues("observaciones9", OperacionInfo.Observaciones9))
            ValoresBook.Add(New CLS_FieldValues("observaciones10", OperacionInfo.Observaciones10))

            ' Ten extra numeric columns are always sent as Float, so a zero value is written
            ' rather than skipped.
            ValoresBook.Add(New CLS_FieldValues("extraNumerico1", OperacionInfo.ExtraNumerico1, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("extraNumerico2", OperacionInfo.ExtraNumerico2, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("extraNumerico3", OperacionInfo.ExtraNumerico3, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("extraNumerico4", OperacionInfo.ExtraNumerico4, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("extraNumerico5", OperacionInfo.ExtraNumerico5, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("extraNumerico6", OperacionInfo.ExtraNumerico6, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("extraNumerico7", OperacionInfo.ExtraNumerico7, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("extraNumerico8", OperacionInfo.ExtraNumerico8, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("extraNumerico9", OperacionInfo.ExtraNumerico9, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("extraNumerico10", OperacionInfo.ExtraNumerico10, ModEnums.FieldType.Float))

            ' Taxed bases and IVA totals are split by rate bucket: 0, 10 and 15 for bases, and 10
            ' and 15 for IVA.
            ValoresBook.Add(New CLS_FieldValues("totalGravado0", OperacionInfo.TotalGravado0, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("totalGravado10", OperacionInfo.TotalGravado10, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("totalGravado15", OperacionInfo.TotalGravado15, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("totalIva10", OperacionInfo.TotalIva10, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("totalIva15", OperacionInfo.TotalIva15, ModEnums.FieldType.Float))

            ' Withheld ISR and IVA amounts, both Float.
            ValoresBook.Add(New CLS_FieldValues("isrRetenido", OperacionInfo.IsrRetenido, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("ivaRetenido", OperacionInfo.IvaRetenido, ModEnums.FieldType.Float))

            'Impuesto sobre hospedaje
            ValoresBook.Add(New CLS_FieldValues("ISHPorciento", OperacionInfo.ISHPorciento, ModEnums.FieldType.Float))
            ' The hospitality tax percentage above and this amount are independent values; no
            ' check ties one to the other.
            ValoresBook.Add(New CLS_FieldValues("ISHImporte", OperacionInfo.ISHImporte, ModEnums.FieldType.Float))

            ' Each local withheld and transferred tax is sent as three columns: a text description
            ' plus Float rate and amount.
            ValoresBook.Add(New CLS_FieldValues("impLocRetenidoDescripcion", OperacionInfo.ImpLocRetenidoDescripcion))
            ValoresBook.Add(New CLS_FieldValues("impLocRetenidoTasa", OperacionInfo.ImpLocRetenidoTasa, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("impLocRetenidoImporte", OperacionInfo.ImpLocRetenidoImporte, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("impLocTrasladoDescripcion", OperacionInfo.ImpLocTrasladoDescripcion))
            ValoresBook.Add(New CLS_FieldValues("impLocTrasladoTasa", OperacionInfo.ImpLocTrasladoTasa, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("impLocTrasladoImporte", OperacionInfo.ImpLocTrasladoImporte, ModEnums.FieldType.Float))

            'Columnas Nuevas
            ValoresBook.Add(New CLS_FieldValues("receiverCuenta", OperacionInfo.Receptor.ClaveCliente))

            ' Only the trade name, legal name, neighbourhood and state of EntregarA are mapped.
            ' The rest of its address is not sent.
            ValoresBook.Add(New CLS_FieldValues("entregarANombreComercial", OperacionInfo.EntregarA.NombreComercial))
            ValoresBook.Add(New CLS_FieldValues("entregarARazonSocial", OperacionInfo.EntregarA.RazonSocial))
            ValoresBook.Add(New CLS_FieldValues("entregarAColonia", OperacionInfo.EntregarA.DomicilioFical.Colonia))
            ValoresBook.Add(New CLS_FieldValues("entregarAEstado", OperacionInfo.EntregarA.DomicilioFical.Estado))

            ' numeroCtaPago takes its value from NumCtaPago; the names differ.
            ValoresBook.Add(New CLS_FieldValues("numeroCtaPago", OperacionInfo.NumCtaPago))
            ValoresBook.Add(New CLS_FieldValues("folioFiscalOriginal", OperacionInfo.FolioFiscalOriginal))
            ' serieFolioFscOrig takes its value from SerieFolioFiscalOriginal.
            ValoresBook.Add(New CLS_FieldValues("serieFolioFscOrig", OperacionInfo.SerieFolioFiscalOriginal))
            ' A Date that was never set holds the Visual Basic default of year 1, which fails this
            ' test, so the column is left out instead of storing that placeholder. Only dates
            ' after the cutoff in the condition are sent.
            If (OperacionInfo.FechaFolioFiscalOriginal > #1/1/1950#) Then
                ValoresBook.Add(New CLS_FieldValues("fechaFolioFiscalOrig", OperacionInfo.FechaFolioFiscalOriginal, ModEnums.FieldType.DateTime))
            End If
            ' The original amount is sent even when the original date above was skipped.
            ValoresBook.Add(New CLS_FieldValues("montoFolioFiscalOrig", OperacionInfo.MontoFolioFiscalOriginal, ModEnums.FieldType.Float))
            ' Tax registration number and fiscal residence go as text.
            ValoresBook.Add(New CLS_FieldValues("numRegIdTrib", OperacionInfo.NumRegIdTrib))
            ValoresBook.Add(New CLS_FieldValues("residenciaFiscal", OperacionInfo.ResidenciaFiscal))

            'Ampliacion del excel schema 4.0
            ValoresBook.Add(New CLS_FieldValues("UUIDCFDIRelacionado", OperacionInfo.UUIDCFDIRelacionado))
            ' Related-document UUID and relation type are always sent, even if empty.
            ValoresBook.Add(New CLS_FieldValues("TipoRelacionCFDIRelacionado", OperacionInfo.TipoRelacionCFDIRelacionado))
            ValoresBook.Add(New CLS_FieldValues("usoCFDI", OperacionInfo.UsoCFDI))

            ' Folio number, folio series, invoice date, PDF file name and payment value are
            ' optional. Each is added only when non-empty, or for the date only when it passes the
            ' same cutoff as above. Unlike NumeroControl these are not trimmed, so a
            ' whitespace-only value is still sent.
            If Not String.IsNullOrEmpty(OperacionInfo.FolioNumber) Then
                ValoresBook.Add(New CLS_FieldValues("folioNumero", OperacionInfo.FolioNumber))
            End If
            If Not String.IsNullOrEmpty(OperacionInfo.FolioSerie) Then
                ValoresBook.Add(New CLS_FieldValues("folioSerie", OperacionInfo.FolioSerie))
            End If
            ' Same unset-date guard as for the original folio date.
            If OperacionInfo.InvoiceDate > #1/1/1950# Then
                ValoresBook.Add(New CLS_FieldValues("invoiceDate", OperacionInfo.InvoiceDate, ModEnums.FieldType.DateTime))
            End If
            If Not String.IsNullOrEmpty(OperacionInfo.PDFFile) Then
                ValoresBook.Add(New CLS_FieldValues("pdf_file", OperacionInfo.PDFFile))
            End If

            ' The pago column is added only when the value is non-empty.
            If Not String.IsNullOrEmpty(OperacionInfo.Pago) Then
                ValoresBook.Add(New CLS_FieldValues("pago", OperacionInfo.Pago))
            End If

            ' Departamento is always sent, while CveCtaContable below is sent only when it is
            ' non-empty.
            ValoresBook.Add(New CLS_FieldValues("Departamento", OperacionInfo.Departamento))
            If Not String.IsNullOrEmpty(OperacionInfo.CveCtaContable) Then
                ValoresBook.Add(New CLS_FieldValues("CveCtaContable", OperacionInfo.CveCtaContable))
            End If
            ' existePropina is filled from Propina and written as Float.
            ValoresBook.Add(New CLS_FieldValues("existePropina", OperacionInfo.Propina, ModEnums.FieldType.Float))
            ' Only a strictly positive grand total is sent. Zero or a negative value leaves the
            ' granTotal column out of the list.
            If OperacionInfo.GranTotal > 0 Then
                ValoresBook.Add(New CLS_FieldValues("granTotal", OperacionInfo.GranTotal, ModEnums.FieldType.Float))
            End If

            ' UUID is sent on every update, even when empty.
            ValoresBook.Add(New CLS_FieldValues("UUID", OperacionInfo.UUID))
            'Se agregan dos nuevos campos informativos (usados en la integración con contpaq)
            ValoresBook.Add(New CLS_FieldValues("cxcFolioPoliza", OperacionInfo.cxcFolioPoliza))
            ' Both cxcFolioPoliza values are copied as text without any checks.
            ValoresBook.Add(New CLS_FieldValues("cxcFolioPolizaCanc", OperacionInfo.cxcFolioPolizaCanc))

            ' This is one of only two entries typed as Int. The other is identificationPrefix in
            ' the detail lines.
            ValoresBook.Add(New CLS_FieldValues("CveCtaContablePago", OperacionInfo.CveCtaContablePago, ModEnums.FieldType.Int))

            ' Observation columns 11 to 25 start with a capital letter, unlike observaciones1 to
            ' 10 above. They are passed exactly as written.
            ValoresBook.Add(New CLS_FieldValues("Observaciones11", OperacionInfo.Observaciones11))
            ValoresBook.Add(New CLS_FieldValues("Observaciones12", OperacionInfo.Observaciones12))
            ValoresBook.Add(New CLS_FieldValues("Observaciones13", OperacionInfo.Observaciones13))
            ValoresBook.Add(New CLS_FieldValues("Observaciones14", OperacionInfo.Observaciones14))
            ValoresBook.Add(New CLS_FieldValues("Observaciones15", OperacionInfo.Observaciones15))
            ValoresBook.Add(New CLS_FieldValues("Observaciones16", OperacionInfo.Observaciones16))
            ValoresBook.Add(New CLS_FieldValues("Observaciones17", OperacionInfo.Observaciones17))
            ValoresBook.Add(New CLS_FieldValues("Observaciones18", OperacionInfo.Observaciones18))
            ValoresBook.Add(New CLS_FieldValues("Observaciones19", OperacionInfo.Observaciones19))
            ValoresBook.Add(New CLS_FieldValues("Observaciones20", OperacionInfo.Observaciones20))
            ValoresBook.Add(New CLS_FieldValues("Observaciones21", OperacionInfo.Observaciones21))
            ValoresBook.Add(New CLS_FieldValues("Observaciones22", OperacionInfo.Observaciones22))
            ValoresBook.Add(New CLS_FieldValues("Observaciones23", OperacionInfo.Observaciones23))
            ValoresBook.Add(New CLS_FieldValues("Observaciones24", OperacionInfo.Observaciones24))
            ValoresBook.Add(New CLS_FieldValues("Observaciones25", OperacionInfo.Observaciones25))

            ' IIf maps the Boolean to 1 or 0, and that number is stored as Float. For example,
            ' True becomes 1.
            ValoresBook.Add(New CLS_FieldValues("generaNotaAnticipo", IIf(OperacionInfo.GenNotaAnticipo, 1, 0), ModEnums.FieldType.Float))

            'Se agrega los campos de estado pagado y el id del cliente en la base del tool
            ValoresBook.Add(New CLS_FieldValues("estadoPagado", OperacionInfo.EstadoPagado, ModEnums.FieldType.Float))
            ' Paid status and client id are both sent as Float.
            ValoresBook.Add(New CLS_FieldValues("idCliente", OperacionInfo.IDCliente, ModEnums.FieldType.Float))
            ' The importeHosp columns are filled from the ImpSanAmbiental properties, so the
            ' column names and property names do not match.
            ValoresBook.Add(New CLS_FieldValues("importeHospImpPorciento", OperacionInfo.ImpSanAmbientalPorciento, ModEnums.FieldType.Float))
            ValoresBook.Add(New CLS_FieldValues("importeHospImpImporte", OperacionInfo.ImpSanAmbientalImporte, ModEnums.FieldType.Float))
            ' impuestosLocales goes without a field type, like the text columns.
            ValoresBook.Add(New CLS_FieldValues("impuestosLocales", OperacionInfo.ImpuestosLocales))

            'Ahora los valores Detalle

            Dim ValoresBookDetalle As New List(Of List(Of CLS_FieldValues))
            ' Builds one list per detail line, in the order of OperacionInfo.Detalle. An empty
            ' Detalle gives an empty outer list, and a Detalle of Nothing throws here.
            For Each ODInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                ' A new list is made on each pass, so detail lines never share entries.
                Dim DetalleBook As New List(Of CLS_FieldValues)

                With ODInfo
                    ' identificationPrefix is filled from Identificacion and typed Int.
                    DetalleBook.Add(New CLS_FieldValues("identificationPrefix", .Identificacion, ModEnums.FieldType.Int))
                    DetalleBook.Add(New CLS_FieldValues("codigo", .Codigo))
                    DetalleBook.Add(New CLS_FieldValues("cantidad", .Cantidad, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("unidades", .Unidades))
                    DetalleBook.Add(New CLS_FieldValues("descripcion", .Descripcion))
                    DetalleBook.Add(New CLS_FieldValues("valorUnitario", .ValorUnitario, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("importe", .Importe, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("ivaPorciento", .IvaPorciento, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("observaciones", .Observaciones))
                    ' Both exclusion flags become 1 or 0 via IIf, so True is stored as 1.
                    ' exclurIMP is filled from ExcluirDeImpresion.
                    DetalleBook.Add(New CLS_FieldValues("excluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("exclurIMP", IIf(.ExcluirDeImpresion, 1, 0), ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("pedimento", .Pedimento))
                    ' The pedimento date goes without a DateTime type and has no unset-date guard,
                    ' unlike the header dates.
                    DetalleBook.Add(New CLS_FieldValues("fhaPedimento", .FhaPedimento))
                    DetalleBook.Add(New CLS_FieldValues("aduanaPedimento", .AduanaPedimento))
                    DetalleBook.Add(New CLS_FieldValues("cuentaPredial", .CuentaPredial))

                    'Version 2 de las anteformas
                    DetalleBook.Add(New CLS_FieldValues("descuentoPorciento", .DescuentoPorciento, ModEnums.FieldType.Float))
                    ' The capitalised DescuentoImporte column here and
                    ' descuentoImporteNivelConcepto below both read the same DescuentoImporte
                    ' property, so they always carry equal values.
                    DetalleBook.Add(New CLS_FieldValues("DescuentoImporte", .DescuentoImporte, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("ivaImporte", .IvaImporte, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("iepsImporte", .IepsImporte, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("iepsPorcentaje", .IepsPorcentaje, ModEnums.FieldType.Float))
                    ' ivaPorciento and ivaImporte are added a second time here from the same
                    ' properties used earlier in this list, so each pair of entries holds the same
                    ' value.
                    DetalleBook.Add(New CLS_FieldValues("ivaPorciento", .IvaPorciento, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("ivaImporte", .IvaImporte, ModEnums.FieldType.Float))

                    ' Withheld IVA, ISR and IEPS are each sent as an amount and a percentage, all
                    ' Float.
                    DetalleBook.Add(New CLS_FieldValues("ivaRetImporte", .IVARetImporte, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("ivaRetPorcentaje", .IVARetPorcentaje, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("isrRetImporte", .ISRRetImporte, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("isrRetPorcentaje", .ISRRetPorcentaje, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("iepsRetImporte", .IepsRetImporte, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("iepsRetPorcentaje", .IepsRetPorcentaje, ModEnums.FieldType.Float))

                    ' Nuevos campos schema 4.0 preliminar
                    DetalleBook.Add(New CLS_FieldValues("claveProdServ", .ClaveProdServ))
                    ' Product/service key and unit key go as text.
                    DetalleBook.Add(New CLS_FieldValues("claveUnidad", .ClaveUnidad))
                    DetalleBook.Add(New CLS_FieldValues("descuentoImporteNivelConcepto", .DescuentoImporte, ModEnums.FieldType.Float))

                    ' Detail observations 2 to 10 sit here, while the first one is the
                    ' observaciones column added near the top of this list.
                    DetalleBook.Add(New CLS_FieldValues("observaciones2", .Observaciones2))
                    DetalleBook.Add(New CLS_FieldValues("observaciones3", .Observaciones3))
                    DetalleBook.Add(New CLS_FieldValues("observaciones4", .Observaciones4))
                    DetalleBook.Add(New CLS_FieldValues("observaciones5", .Observaciones5))

                    DetalleBook.Add(New CLS_FieldValues("observaciones6", .Observaciones6))
                    DetalleBook.Add(New CLS_FieldValues("observaciones7", .Observaciones7))
                    DetalleBook.Add(New CLS_FieldValues("observaciones8", .Observaciones8))
                    DetalleBook.Add(New CLS_FieldValues("observaciones9", .Observaciones9))
                    DetalleBook.Add(New CLS_FieldValues("observaciones10", .Observaciones10))

                    ' Ten extra numeric columns per line, always sent as Float.
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico1", .ExtraNumerico1, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico2", .ExtraNumerico2, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico3", .ExtraNumerico3, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico4", .ExtraNumerico4, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico5", .ExtraNumerico5, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico6", .ExtraNumerico6, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico7", .ExtraNumerico7, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico8", .ExtraNumerico8, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico9", .ExtraNumerico9, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("extraNumerico10", .ExtraNumerico10, ModEnums.FieldType.Float))

                    ' The IVA and IEPS transfer types go as text.
                    DetalleBook.Add(New CLS_FieldValues("tipoIVATrasladado", .TipoIVATrasladado))
                    DetalleBook.Add(New CLS_FieldValues("tipoIEPSTrasladado", .TipoIEPSTrasladado))

                    ' BaseGravada goes as Float and DescripcionLarga as text.
                    DetalleBook.Add(New CLS_FieldValues("BaseGravada", .BaseGravada, ModEnums.FieldType.Float))
                    DetalleBook.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))

                    'Anteformas
                    DetalleBook.Add(New CLS_FieldValues("GeneraISH", .GeneraISH, ModEnums.FieldType.Float))

                End With
                ' The finished line list is added after the With block, so its position in
                ' ValoresBookDetalle matches its position in Detalle.
                ValoresBookDetalle.Add(DetalleBook)

            Next
            Dim ExisteActualizacion As Integer = 0
            ' Sends BookId, the header list, the per-line lists, the record Id and the connection
            ' string in one call. The Integer it returns is the only signal of success.
            ExisteActualizacion = Functions.UpdateinBook(Year, ValoresBook, ValoresBookDetalle, OperacionInfo.Id, ConnectionString)

            ' Returns the Id when UpdateinBook reports more than zero, otherwise 0. For example,
            ' with Id 42 a result of 1 gives 42 and a result of 0 gives 0. When Id is itself 0 the
            ' caller gets 0 either way.
            Return CInt(IIf(ExisteActualizacion > 0, OperacionInfo.Id, 0))
        Catch ex As Exception
            ' Any exception from building the lists or from the update reaches the caller, and
            ' nothing is retried or rolled back here.
            Throw (ex)
        End Try
    End Function


#End Region

End Class
