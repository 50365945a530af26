' Fills a CLS_gComprobanteInfo record from an invoice XML file, with one shared function for the
' cfdv2_2 schema and one for cfdv3_2. Both read the file text through
' CLS_ImportCFDBAL.ReadTextFile, remove the addenda and complementos nodes from that text, and
' load what remains into a DataSet. Header fields come from a typed Comprobante, while line items
' come from the rows of the DataSet table indexed by p.a(917051442). The 2.2 path loads its
' Comprobante from the file path and stores the caller's Id. The 3.2 path takes its Comprobante
' from the caller and also reads the FechaTimbrado, NoCertificadoSAT, seal and UUID values from
' the first row of a second table. Each function returns the record it was given, or a new one
' when Nothing is passed.
Imports System.IO
Imports System.Globalization
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business
    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' Header values come from a cfdv2_2.Comprobante loaded from FullFileName, and each row of
        ''' the line-item table adds one detail. The results are written into gComprobanteInfo, and
        ''' IdgMaestra is set to Id. Values are overwritten on the passed record, so a reused record
        ''' keeps any field this method does not set. Exceptions from reading, parsing or missing
        ''' elements are rethrown to the caller.
        ''' </summary>
        Public Shared Function CreategComprobanteObject2_2(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As CLS_gComprobanteInfo
            Try


                Dim ComprobanteInfo As New CLS_ComprobanteInfo()
                ' CFDXML holds the raw file text, and both Remove calls below work on this
                ' property. They must run before the StringReader is built, so the DataSet sees
                ' the text as those calls leave it.
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing)

                Dim addendaBAL As New CLS_AddendaBAL()
                addendaBAL.RemoveAddendaNode(ComprobanteInfo)

                Dim ioXMLBAL As New CLS_IoXMLBAL()
                ioXMLBAL.RemoveComplementosNode(ComprobanteInfo)

                Dim xml As New StringReader(ComprobanteInfo.CFDXML)
                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New CLS_gComprobanteInfo()
                End If
                ' ReadXml infers a table for each repeated or attributed element, and each
                ' occurrence becomes a row. That is how the line-item loop below gets one row per
                ' item.
                Dim resultDS As New DataSet()


                resultDS.ReadXml(xml)
                ' This object is loaded from the file path, not from the edited CFDXML text. The
                ' typed header values therefore come from the file as stored, while the line items
                ' come from the text after the node removals.
                Dim Comprobante As cfdv2_2.Comprobante = cfdv2_2.Comprobante.LoadFromFile(FullFileName)

                Dim gComprobanteDetalleInfoList As New List(Of CLS_gComprobanteDetalleInfo)


                ' A missing serie is set to an empty string on the loaded object itself, so Serie
                ' is never Nothing on the record.
                If Comprobante.serie Is Nothing Then
                    Comprobante.serie = String.Empty
                End If
                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New CLS_gComprobanteInfo()
                End If
                With gComprobanteInfo

                    .CondicionesDePago = Comprobante.condicionesDePago
                    .Descuento = CDbl(Comprobante.descuento)
                    ' Address fields are copied only when the fiscal address element exists.
                    ' Otherwise a reused record keeps its earlier address values.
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
                    ' No separate timestamp is read in this path, so FechaTimbrado takes the
                    ' invoice date.
                    .FechaTimbrado = .InvoiceDate
                    .Folio = Comprobante.folio
                    .FormaDePago = Comprobante.formaDePago
                    .IdgMaestra = Id

                    ' Only the IVA transfers are added to Iva. With no transfers, Iva keeps
                    ' whatever value the record already had.
                    If Comprobante.Impuestos.Traslados.Count > 0 Then
                        .Iva = 0
                        For Each Traslado As cfdv2_2.ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                            ' Example: an IVA transfer of 16.00 and a non-IVA transfer of 5.00
                            ' give Iva = 16.00, because the second amount is skipped.
                            If Traslado.impuesto = cfdv2_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then .Iva += CDbl(Traslado.importe)
                        Next
                    End If

                    ' As with the issuer, receptor address fields are left untouched when the
                    ' Domicilio element is absent.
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
                    .Subtotal = CDbl(Comprobante.subTotal)
                    .Total = CDbl(Comprobante.total)

                    ' The table indexed by p.a(917051442) must exist; otherwise Tables returns
                    ' Nothing and reading Rows throws. Each column is checked with
                    ' Columns.Contains because inference creates only the columns present in the
                    ' file. A missing column leaves that property unset on the new detail.
                    For Each resRow As DataRow In resultDS.Tables(p.a(917051442)).Rows
                        Dim gCD As New CLS_gComprobanteDetalleInfo()

                        Dim column As Boolean = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917065032))
                        If CBool(column.ToString()) Then
                            ' A DBNull cell gives an empty string from ToString, so an item
                            ' lacking this value gets an empty NoIdentificacion.
                            gCD.NoIdentificacion = resRow(p.a(917065032)).ToString()
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917051395))
                        If CBool(column.ToString()) Then
                            ' An empty cell gives "" from ToString, and parsing "" throws
                            ' FormatException. Numbers are read with the invariant culture.
                            gCD.Cantidad = Double.Parse(resRow(p.a(917051395)).ToString(), CultureInfo.InvariantCulture)
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917051408))
                        If CBool(column.ToString()) Then
                            gCD.Descripcion = resRow(p.a(917051408)).ToString()
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917052386))
                        If CBool(column.ToString()) Then
                            ' Example: "1234.50" parses to 1234.5 even on a machine whose decimal
                            ' separator is a comma.
                            gCD.Importe = Double.Parse(resRow(p.a(917052386)).ToString(), CultureInfo.InvariantCulture)
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917065041))
                        If CBool(column.ToString()) Then
                            gCD.Unidad = resRow(p.a(917065041)).ToString()
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917065004))
                        If CBool(column.ToString()) Then
                            gCD.valorUnitario = Double.Parse(resRow(p.a(917065004)).ToString(), CultureInfo.InvariantCulture)
                        End If

                        ' This path reads no per-item taxes, so the transfer and withholding
                        ' fields are set to zero and empty strings.
                        gCD.Tras_Base = Decimal.Zero
                        gCD.Tras_Impuesto = String.Empty
                        gCD.Tras_TipoFactor = String.Empty
                        gCD.Tras_TasaoCuota = Decimal.Zero
                        gCD.Tras_Importe = Decimal.Zero

                        gCD.Ret_Base = Decimal.Zero
                        gCD.Ret_Impuesto = String.Empty
                        gCD.Ret_TipoFactor = String.Empty
                        gCD.Ret_TasaoCuota = Decimal.Zero
                        gCD.Ret_Importe = Decimal.Zero


                        gComprobanteDetalleInfoList.Add(gCD)
                    Next

                    ' The new list replaces any Detalle already on a reused record instead of
                    ' adding to it.
                    .Detalle = gComprobanteDetalleInfoList

                End With

                Return gComprobanteInfo

            Catch ex As Exception
                Throw ex

            End Try
        End Function


        ''' <summary>
        ''' Applies the same mapping as CreategComprobanteObject2_2 to a cfdv3_2.Comprobante
        ''' supplied by the caller, which must not be Nothing. FullFileName is read only to build
        ''' the DataSet, so the object and the file must describe the same invoice for the header
        ''' and line items to match. IdgMaestra is set to 0, and the per-item tax fields are left as
        ''' a new detail object has them.
        ''' </summary>
        Public Shared Function CreategComprobanteObject(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal Comprobante As cfdv3_2.Comprobante, ByVal FullFileName As String) As CLS_gComprobanteInfo
            Try


                Dim ComprobanteInfo As New CLS_ComprobanteInfo()
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing)

                Dim addendaBAL As New CLS_AddendaBAL()
                addendaBAL.RemoveAddendaNode(ComprobanteInfo)

                Dim ioXMLBAL As New CLS_IoXMLBAL()
                ioXMLBAL.RemoveComplementosNode(ComprobanteInfo)

                Dim xml As New StringReader(ComprobanteInfo.CFDXML)
                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New CLS_gComprobanteInfo()
                End If
                Dim resultDS As New DataSet()


                resultDS.ReadXml(xml)

                ' IIf evaluates both arguments before choosing, which is harmless here since both
                ' are plain values. serie stays as it is or becomes an empty string.
                Comprobante.serie = CStr(IIf(Comprobante.serie IsNot Nothing, Comprobante.serie, String.Empty))
                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New CLS_gComprobanteInfo()
                End If
                With gComprobanteInfo
                    .CondicionesDePago = Comprobante.condicionesDePago
                    .Descuento = CDbl(Comprobante.descuento)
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
                    ' FechaTimbrado, NoCertificadoSAT, SelloCFD, SelloSAT and UUID are read from
                    ' Rows(0) of the table indexed by p.a(917050697). That table must exist with
                    ' at least one row, or the whole call throws. CDate parses the text using the
                    ' current culture.
                    .FechaTimbrado = CDate(resultDS.Tables(p.a(917050697)).Rows(0)(p.a(917064432)).ToString())
                    .Folio = Comprobante.folio
                    .FormaDePago = Comprobante.formaDePago
                    ' Set to 0 on every call, since this path takes no Id parameter.
                    .IdgMaestra = 0

                    ' This uses the same IVA-only summation as the 2.2 path. Iva is reset only
                    ' when at least one transfer exists.
                    If Comprobante.Impuestos.Traslados.Count > 0 Then
                        .Iva = 0
                        For Each Traslado As cfdv3_2.ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                            If Traslado.impuesto = cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then .Iva += CDbl(Traslado.importe)
                        Next
                    End If

                    ' ToString turns a DBNull cell into an empty string, so a missing value here
                    ' gives an empty NoCertificadoSAT rather than an error.
                    .NoCertificadoSAT = resultDS.Tables(p.a(917050697)).Rows(0)(p.a(917051622)).ToString()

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
                    .SelloCFD = resultDS.Tables(p.a(917050697)).Rows(0)(p.a(917065089)).ToString()
                    .SelloSAT = resultDS.Tables(p.a(917050697)).Rows(0)(p.a(917065118)).ToString()
                    .Serie = Comprobante.serie
                    .Subtotal = CDbl(Comprobante.subTotal)
                    .Total = CDbl(Comprobante.total)
                    .UUID = resultDS.Tables(p.a(917050697)).Rows(0)(p.a(917077756)).ToString()
                    Dim gComprobanteDetalleInfoList As New List(Of CLS_gComprobanteDetalleInfo)()

                    ' Each line-item row is copied column by column as in the 2.2 path, with the
                    ' same Columns.Contains guard. Numbers are parsed with the invariant culture,
                    ' so an empty cell in a numeric column throws FormatException.
                    For Each resRow As DataRow In resultDS.Tables(p.a(917051442)).Rows
                        Dim gCD As New CLS_gComprobanteDetalleInfo()

                        Dim column As Boolean = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917065032))
                        If CBool(column.ToString()) Then
                            gCD.NoIdentificacion = resRow(p.a(917065032)).ToString()
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917051395))
                        If CBool(column.ToString()) Then
                            gCD.Cantidad = Double.Parse(resRow(p.a(917051395)).ToString(), CultureInfo.InvariantCulture)
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917051408))
                        If CBool(column.ToString()) Then
                            gCD.Descripcion = resRow(p.a(917051408)).ToString()
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917052386))
                        If CBool(column.ToString()) Then
                            gCD.Importe = Double.Parse(resRow(p.a(917052386)).ToString(), CultureInfo.InvariantCulture)
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917065041))
                        If CBool(column.ToString()) Then
                            gCD.Unidad = resRow(p.a(917065041)).ToString()
                        End If
                        column = resultDS.Tables(p.a(917051442)).Columns.Contains(p.a(917065004))
                        If CBool(column.ToString()) Then
                            gCD.valorUnitario = Double.Parse(resRow(p.a(917065004)).ToString(), CultureInfo.InvariantCulture)
                        End If
                        ' No Tras_ or Ret_ fields are assigned here, unlike in the 2.2 path.
                        gComprobanteDetalleInfoList.Add(gCD)
                    Next
                    ' As in the 2.2 path, any Detalle list already on a reused record is replaced.
                    .Detalle = gComprobanteDetalleInfoList

                End With


                Return gComprobanteInfo

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
