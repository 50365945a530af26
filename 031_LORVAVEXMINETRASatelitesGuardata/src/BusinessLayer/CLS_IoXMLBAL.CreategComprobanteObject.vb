' Builds the flat CLS_gComprobanteInfo record from an invoice XML file, with one shared function
' per schema version (2.2 and 3.2). Each function reads the file as text, removes the addenda and
' complement nodes, and loads what remains into an untyped DataSet; the inferred "Concepto" table
' supplies the line items. Header fields come from a typed Comprobante. The 2.2 path loads that
' object from the file itself, while the 3.2 path receives it from the caller and also reads stamp
' values from the DataSet's "TimbreFiscalDigital" table. Both fill the record passed in, creating
' one when it is Nothing, and return it.
Imports System.IO
Imports System.Globalization
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv2_2
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Guardata.ExtractorXML.TimbreV32
Imports ThoughtWorks.QRCode.Codec
Imports System.Drawing.Imaging
Imports System.Xml.XPath
Imports System.Data.SqlClient

Namespace BusinessLayer
Partial Public Class CLS_IoXMLBAL

    ''' <summary>
    ''' Retorno un objeto con el encabezado del comprobante
    ''' </summary>
    Public Shared Function CreategComprobanteObject2_2(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As CLS_gComprobanteInfo
        Try

            ' ComprobanteInfo serves only to carry the XML text through ReadTextFile and the two
            ' node-removal helpers, which work on its CFDXML.
            Dim ComprobanteInfo As New CLS_ComprobanteInfo
            Dim gIo As New CLS_IoXMLBAL
            ComprobanteInfo.CFDXML = gIo.ReadTextFile(FullFileName, Nothing)
            'Remuevo y/o agrego los nodos que requiera
            gIo.RemoveAddendaNode(ComprobanteInfo)
            gIo.RemoveComplementosNode(ComprobanteInfo)

            ' The reader wraps the text left after both removals, so the DataSet never sees
            ' addenda or complement elements. The typed Comprobante below is loaded from the
            ' original file, not from this text.
            Dim strReader As New StringReader(ComprobanteInfo.CFDXML)

            ' Callers may pass Nothing. When they pass an existing record, any field this method
            ' does not assign, such as the issuer address when no fiscal address exists, keeps its
            ' earlier value.
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If

            Dim dsComprobante As New DataSet
            ' ReadXml infers one table per repeated element name and turns attributes into
            ' columns. A column exists if at least one element of that name carries the attribute.
            dsComprobante.ReadXml(strReader)
            '----------------------------------------------------
            Dim Comprobante As Facturak.EntityObjects.cfdv2_2.Comprobante = Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FullFileName)

            Dim gComprobanteDetalle As New List(Of CLS_gComprobanteDetalleInfo)
            ' Replacing a missing serie with an empty string guarantees that .Serie is never
            ' Nothing in the returned record.
            If Comprobante.serie Is Nothing Then
                Comprobante.serie = String.Empty
            End If

            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If

            With gComprobanteInfo
                .CondicionesDePago = Comprobante.condicionesDePago
                .Descuento = Convert.ToDouble(Comprobante.descuento)

                'Informacion del Emisor
                If Comprobante.Emisor.DomicilioFiscal IsNot Nothing Then
                    ' These seven assignments run only when a fiscal address exists, so a reused
                    ' record keeps its previous issuer address otherwise.
                    .EmisorCalle = Comprobante.Emisor.DomicilioFiscal.calle
                    .EmisorCodigoPostal = Comprobante.Emisor.DomicilioFiscal.codigoPostal
                    .EmisorColonia = Comprobante.Emisor.DomicilioFiscal.colonia
                    .EmisorEstado = Comprobante.Emisor.DomicilioFiscal.estado
                    .EmisorMunicipio = Comprobante.Emisor.DomicilioFiscal.municipio
                    .EmisorNoExterior = Comprobante.Emisor.DomicilioFiscal.noExterior
                    .EmisorPais = Comprobante.Emisor.DomicilioFiscal.pais
                End If
                .EmisorRazonSocial = Comprobante.Emisor.nombre
                .EmisorRFC = Comprobante.Emisor.rfc

                .InvoiceDate = Comprobante.fecha
                ' This path reads no stamp, so FechaTimbrado receives the same value as the
                ' invoice date.
                .FechaTimbrado = .InvoiceDate
                .Folio = Comprobante.folio
                .FormaDePago = Comprobante.formaDePago
                ' The caller's Id is written as IdgMaestra, unlike the 3.2 path, which writes 0.
                .IdgMaestra = Id
                ' Only the IVA transfers are added to Iva. With none, Iva keeps whatever the
                ' passed-in record already held.
                If Comprobante.Impuestos.Traslados.Count > 0 Then
                    .Iva = 0
                    For Each Traslado As Facturak.EntityObjects.cfdv2_2.ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                        ' Only IVA transfers are summed. For example, an IVA transfer of 160.00
                        ' plus a non-IVA transfer of 30.00 gives Iva = 160. Iva is reset to 0
                        ' first, so a reused record does not accumulate totals.
                        If Traslado.impuesto = Facturak.EntityObjects.cfdv2_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then .Iva += Convert.ToDouble(Traslado.importe)
                    Next
                End If

                'Informacion del Receptor
                If Comprobante.Receptor.Domicilio IsNot Nothing Then
                    .ReceptorCalle = Comprobante.Receptor.Domicilio.calle
                    .ReceptorCodigoPostal = Comprobante.Receptor.Domicilio.codigoPostal
                    .ReceptorColonia = Comprobante.Receptor.Domicilio.colonia
                    .ReceptorEstado = Comprobante.Receptor.Domicilio.estado
                    .ReceptorMunicipio = Comprobante.Receptor.Domicilio.municipio
                    .ReceptorNoExterior = Comprobante.Receptor.Domicilio.noExterior
                    .ReceptorPais = Comprobante.Receptor.Domicilio.pais
                End If
                .ReceptorRazonSocial = Comprobante.Receptor.nombre
                .ReceptorRFC = Comprobante.Receptor.rfc

                .Serie = Comprobante.serie
                .Subtotal = Convert.ToDouble(Comprobante.subTotal)
                .Total = Convert.ToDouble(Comprobante.total)
                '*****************************************************************
                'Item Detalle
                For Each item As DataRow In dsComprobante.Tables("Concepto").Rows
                    ' Each Concepto row becomes one detail object, in document order.
                    Dim gDetalleComprobante As New CLS_gComprobanteDetalleInfo
                    ' The column test is a presence check. If the column exists but this
                    ' particular row lacks the attribute, the cell is DBNull and ToString gives
                    ' "". That is harmless for text fields, but Double.Parse on "" throws
                    ' FormatException, which aborts the whole call.
                    If dsComprobante.Tables("Concepto").Columns.Contains("noIdentificacion").ToString Then
                        gDetalleComprobante.NoIdentificacion = item("noIdentificacion").ToString
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("cantidad").ToString Then
                        ' Parsing with InvariantCulture always reads "." as the decimal point. For
                        ' example, "2.5" becomes 2.5 even on a machine whose culture would read
                        ' the dot as a group separator and give 25.
                        gDetalleComprobante.Cantidad = Double.Parse(item("cantidad").ToString, CultureInfo.InvariantCulture)
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("descripcion").ToString Then
                        gDetalleComprobante.Descripcion = item("descripcion").ToString
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("importe").ToString Then
                        gDetalleComprobante.Importe = Double.Parse(item("importe").ToString, CultureInfo.InvariantCulture)
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("unidad").ToString Then
                        gDetalleComprobante.Unidad = item("unidad").ToString
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("valorUnitario").ToString Then
                        gDetalleComprobante.valorUnitario = Double.Parse(item("valorUnitario").ToString, CultureInfo.InvariantCulture)
                    End If

                    ' The transfer and retention detail fields are explicitly zeroed or blanked in
                    ' the 2.2 path. The 3.2 path leaves them at whatever the new detail object
                    ' starts with.
                    gDetalleComprobante.Tras_Base = 0
                    gDetalleComprobante.Tras_Impuesto = ""
                    gDetalleComprobante.Tras_TipoFactor = ""
                    gDetalleComprobante.Tras_TasaoCuota = 0
                    gDetalleComprobante.Tras_Importe = 0
                    gDetalleComprobante.Ret_Base = 0
                    gDetalleComprobante.Ret_Impuesto = ""
                    gDetalleComprobante.Ret_TipoFactor = ""
                    gDetalleComprobante.Ret_TasaoCuota = 0
                    gDetalleComprobante.Ret_Importe = 0

                    gComprobanteDetalle.Add(gDetalleComprobante)
                Next
                '*****************************************************************

                .Detalle = gComprobanteDetalle

            End With

            '******************************************************************

            Return gComprobanteInfo
        Catch ex As Exception
            ' Any failure, including a missing "Concepto" table or a bad number, is passed on to
            ' the caller. The Finally block does nothing.
            Throw ex
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Retorno un objeto con el encabezado del comprobante
    ''' </summary>
    Public Shared Function CreategComprobanteObject(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante, ByVal FullFileName As String) As CLS_gComprobanteInfo
        Try

            Dim ComprobanteInfo As New CLS_ComprobanteInfo
            Dim gIo As New CLS_IoXMLBAL
            ' The 3.2 path prepares the text exactly as the 2.2 path does. Here the DataSet is
            ' also the only source of the stamp fields read further down.
            ComprobanteInfo.CFDXML = gIo.ReadTextFile(FullFileName, Nothing)
            'Remuevo y/o agrego los nodos que requiera
            gIo.RemoveAddendaNode(ComprobanteInfo)
            gIo.RemoveComplementosNode(ComprobanteInfo)


            Dim strReader As New StringReader(ComprobanteInfo.CFDXML)

            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If

            Dim dsComprobante As New DataSet
            dsComprobante.ReadXml(strReader)

            ' IIf evaluates both branches before choosing one. The assignment changes the caller's
            ' own Comprobante object, not a copy made here.
            Comprobante.serie = IIf(Comprobante.serie IsNot Nothing, Comprobante.serie, String.Empty)
            '----------------------------------------------------

            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If

            With gComprobanteInfo
                .CondicionesDePago = Comprobante.condicionesDePago
                ' The remaining header fields are copied from the caller's typed object, so they
                ' reflect whatever that object holds, even if it differs from the file text.
                .Descuento = Convert.ToDouble(Comprobante.descuento)

                'Informacion del Emisor
                If Comprobante.Emisor.DomicilioFiscal IsNot Nothing Then
                    .EmisorCalle = Comprobante.Emisor.DomicilioFiscal.calle
                    .EmisorCodigoPostal = Comprobante.Emisor.DomicilioFiscal.codigoPostal
                    .EmisorColonia = Comprobante.Emisor.DomicilioFiscal.colonia
                    .EmisorEstado = Comprobante.Emisor.DomicilioFiscal.estado
                    .EmisorMunicipio = Comprobante.Emisor.DomicilioFiscal.municipio
                    .EmisorNoExterior = Comprobante.Emisor.DomicilioFiscal.noExterior
                    .EmisorPais = Comprobante.Emisor.DomicilioFiscal.pais
                End If
                .EmisorRazonSocial = Comprobante.Emisor.nombre
                .EmisorRFC = Comprobante.Emisor.rfc

                .InvoiceDate = Comprobante.fecha
                ' Stamp values always come from the first row of "TimbreFiscalDigital". If that
                ' table does not survive the complement removal, Tables returns Nothing and this
                ' line throws. CDate parses the text under the current culture.
                .FechaTimbrado = CDate(dsComprobante.Tables("TimbreFiscalDigital").Rows(0).Item("FechaTimbrado").ToString)
                .Folio = Comprobante.folio
                .FormaDePago = Comprobante.formaDePago
                .IdgMaestra = 0 'Esto se debera actualizar despues de haber hecho el llenado optimo

                ' As in 2.2, only the IVA transfers are added to Iva.
                If Comprobante.Impuestos.Traslados.Count > 0 Then
                    .Iva = 0
                    For Each Traslado As Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                        If Traslado.impuesto = Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then .Iva += Convert.ToDouble(Traslado.importe)
                    Next
                End If

                ' This value comes from the same first stamp row as FechaTimbrado, so all stamp
                ' fields describe one stamp.
                .NoCertificadoSAT = dsComprobante.Tables("TimbreFiscalDigital").Rows(0).Item("noCertificadoSAT").ToString

                'Informacion del Receptor
                If Comprobante.Receptor.Domicilio IsNot Nothing Then
                    .ReceptorCalle = Comprobante.Receptor.Domicilio.calle
                    .ReceptorCodigoPostal = Comprobante.Receptor.Domicilio.codigoPostal
                    .ReceptorColonia = Comprobante.Receptor.Domicilio.colonia
                    .ReceptorEstado = Comprobante.Receptor.Domicilio.estado
                    .ReceptorMunicipio = Comprobante.Receptor.Domicilio.municipio
                    .ReceptorNoExterior = Comprobante.Receptor.Domicilio.noExterior
                    .ReceptorPais = Comprobante.Receptor.Domicilio.pais
                End If
                .ReceptorRazonSocial = Comprobante.Receptor.nombre
                .ReceptorRFC = Comprobante.Receptor.rfc

                ' SelloCFD, SelloSAT and UUID are copied as raw text from that same row, without
                ' any validation.
                .SelloCFD = dsComprobante.Tables("TimbreFiscalDigital").Rows(0).Item("SelloCFD").ToString
                .SelloSAT = dsComprobante.Tables("TimbreFiscalDigital").Rows(0).Item("SelloSAT").ToString
                .Serie = Comprobante.serie
                .Subtotal = Convert.ToDouble(Comprobante.subTotal)
                .Total = Convert.ToDouble(Comprobante.total)
                .UUID = dsComprobante.Tables("TimbreFiscalDigital").Rows(0).Item("UUID").ToString

                ' In this path the detail list is created inside the With block, but it is used
                ' the same way as in the 2.2 path.
                Dim gComprobanteDetalle As New List(Of CLS_gComprobanteDetalleInfo)

                'Item Detalle
                For Each item As DataRow In dsComprobante.Tables("Concepto").Rows
                    Dim gDetalleComprobante As New CLS_gComprobanteDetalleInfo
                    If dsComprobante.Tables("Concepto").Columns.Contains("noIdentificacion").ToString Then
                        gDetalleComprobante.NoIdentificacion = item("noIdentificacion").ToString
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("cantidad").ToString Then
                        gDetalleComprobante.Cantidad = Double.Parse(item("cantidad").ToString, CultureInfo.InvariantCulture)
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("descripcion").ToString Then
                        gDetalleComprobante.Descripcion = item("descripcion").ToString
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("importe").ToString Then
                        gDetalleComprobante.Importe = Double.Parse(item("importe").ToString, CultureInfo.InvariantCulture)
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("unidad").ToString Then
                        gDetalleComprobante.Unidad = item("unidad").ToString
                    End If
                    If dsComprobante.Tables("Concepto").Columns.Contains("valorUnitario").ToString Then
                        gDetalleComprobante.valorUnitario = Double.Parse(item("valorUnitario").ToString, CultureInfo.InvariantCulture)
                    End If
                    ' Tras_ and Ret_ fields are not assigned here, so they keep the defaults of a
                    ' new CLS_gComprobanteDetalleInfo.
                    gComprobanteDetalle.Add(gDetalleComprobante)
                Next

                .Detalle = gComprobanteDetalle
            End With


            ' The returned object is the same instance that was passed in when the caller supplied
            ' one. IdgMaestra is still 0 at this point.
            Return gComprobanteInfo
        Catch ex As Exception
            ' Errors are passed on to the caller, as in the 2.2 path, with nothing cleaned up in
            ' Finally.
            Throw ex
        Finally

        End Try
    End Function

End Class
End Namespace
