' Turns a CFDI invoice XML into the business layer's entity objects: a CLS_gComprobanteInfo header
' plus a list of CLS_gComprobanteDetalleInfo lines. GetConceptos3_3 works only on a DataSet
' already loaded from the XML. It reads each Concepto row and follows key columns through the
' Conceptos, Impuestos, Traslados, Retenciones and Retencion tables to attach tax data.
' CreategComprobanteObject reads the file itself, strips the addenda and complement nodes from the
' text, and loads the result into a DataSet; it also parses the file into a cfdv3_2.Comprobante.
' Header fields come mostly from that typed object and the seal and stamp values from the DataSet,
' while its detail lines get zeroed tax fields and never pass through GetConceptos3_3.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.IO
Imports System.Globalization
Imports System.Math
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace Business
Partial Public Class CLS_IoXMLBAL
#Region "Functions"

    ''' <summary>
    ''' Returns Nothing, not an empty list, when the DataSet has no Concepto table. Otherwise it
    ''' returns one entry per Concepto row, in row order, even when a row has no tax data. Any
    ''' failure is caught and rethrown as a plain Exception whose message carries only the original
    ''' message, so the original exception type and stack are not kept.
    ''' </summary>
    Public Shared Function GetConceptos3_3(ByVal ds As DataSet) As List(Of CLS_gComprobanteDetalleInfo)
        Try

            Dim Conceptos As New List(Of CLS_gComprobanteDetalleInfo)
            Dim o_Concepto As CLS_gComprobanteDetalleInfo

            If Not ds.Tables.Contains("Concepto") Then Return Nothing

            ' Each row gets a fresh object, and any field whose column is absent keeps the
            ' entity's default value.
            For Each drConceptos As DataRow In ds.Tables("Concepto").Rows
                o_Concepto = New CLS_gComprobanteDetalleInfo

                '0.Obtiene el ID Concepto
                Dim blnValid As Boolean = ds.Tables("Concepto").Columns.Contains("noIdentificacion")
                ' blnValid.ToString yields "True" or "False", which converts back to the same
                ' Boolean in the If, so each field is read only when its column exists in the
                ' table.
                If blnValid.ToString Then o_Concepto.NoIdentificacion = drConceptos("noIdentificacion").ToString


                '1.Obtiene la Cantidad
                blnValid = ds.Tables("Concepto").Columns.Contains("Cantidad")
                ' Numeric columns are parsed with the invariant culture, so "2.50" becomes 2.5 on
                ' any machine. An empty or non-numeric cell throws FormatException, which ends the
                ' whole call.
                If blnValid.ToString Then o_Concepto.Cantidad = Double.Parse(drConceptos("Cantidad").ToString, CultureInfo.InvariantCulture)

                '2.Obtiene la Descripcion
                blnValid = ds.Tables("Concepto").Columns.Contains("Descripcion")
                If blnValid.ToString Then o_Concepto.Descripcion = drConceptos("Descripcion").ToString

                '3.Obtiene el Importe
                blnValid = ds.Tables("Concepto").Columns.Contains("Importe")
                If blnValid.ToString Then o_Concepto.Importe = Double.Parse(drConceptos("Importe").ToString, CultureInfo.InvariantCulture)

                '4.Obtiene la Unidad
                blnValid = ds.Tables("Concepto").Columns.Contains("Unidad")
                If blnValid.ToString Then o_Concepto.Unidad = drConceptos("Unidad").ToString

                'Obtiene el valor unitario **GASTOS**
                blnValid = ds.Tables("Concepto").Columns.Contains("ValorUnitario")
                If blnValid.ToString Then o_Concepto.valorUnitario = Double.Parse(drConceptos("ValorUnitario").ToString, CultureInfo.InvariantCulture)

                blnValid = ds.Tables("Concepto").Columns.Contains("ClaveProdServ")
                If blnValid.ToString Then o_Concepto.ClaveProdServ = drConceptos("ClaveProdServ").ToString

                'TEXTO DE LA UNIDAD 
                blnValid = ds.Tables("Concepto").Columns.Contains("ClaveUnidad")
                If blnValid.ToString Then o_Concepto.ClaveUnidad = drConceptos("ClaveUnidad").ToString

                blnValid = ds.Tables("Concepto").Columns.Contains("Descuento")
                ' IIf evaluates both branches and yields an Object. An empty Descuento becomes 0,
                ' and any other value is passed on as text and converted to DescuentoC's type on
                ' assignment.
                If blnValid.ToString Then o_Concepto.DescuentoC = IIf(drConceptos("Descuento").ToString = String.Empty, 0I, drConceptos("Descuento").ToString)
                '#######################################################################
                '############OBTENEMOS LOS DATOS DE IMPUESTOS ##########
                '#######################################################################
                'Como cada concepto puede tener varios datos de impuestos como los puede tener

                If ds.Tables.Contains("Conceptos") AndAlso ds.Tables("Conceptos").Rows.Count > 0 AndAlso _
                   ds.Tables("Concepto").Columns.Contains("IdgMaestraConcepto") AndAlso _
                   ds.Tables("Conceptos").Columns.Contains("IdgMaestraConcepto") Then

                    ' Runs only when the Conceptos table has rows and both it and Concepto carry
                    ' IdgMaestraConcepto. Tax data is linked through key columns, for example:
                    ' concept 3 selects Conceptos rows with IdgMaestraConcepto = 3; a row with
                    ' IdgConcepto 7 selects Impuestos rows with IdgMaestraImpuesto = 7; a row with
                    ' IdgImpuestos 9 selects Traslados rows with IdgMaestraTraslado = 9. Each key
                    ' is written into the filter without quotes, so it is compared as a number.
                    Dim drConIm() As DataRow = ds.Tables("Conceptos").Select(String.Format("IdgMaestraConcepto = {0}", drConceptos("IdgMaestraConcepto")))

                    If Not drConIm Is Nothing AndAlso drConIm.Count > 0 Then

                        ' Transfers and retentions are gathered in two separate passes over the
                        ' same Conceptos rows, and each pass is skipped when its top table is
                        ' missing or empty.
                        If ds.Tables.Contains("Impuestos") AndAlso ds.Tables("Impuestos").Rows.Count > 0 Then
                            For Each drConceptoImp As DataRow In drConIm
                                Dim drImpuestos() As DataRow = ds.Tables("Impuestos").Select(String.Format("IdgMaestraImpuesto = {0}", drConceptoImp("IdgConcepto")))

                                If Not drImpuestos Is Nothing AndAlso drImpuestos.Count > 0 Then

                                    If ds.Tables.Contains("Traslados") AndAlso ds.Tables("Traslados").Rows.Count > 0 Then
                                        For Each drImpuesto As DataRow In drImpuestos
                                            Dim drTraslados() As DataRow = ds.Tables("Traslados").Select(String.Format("IdgMaestraTraslado = {0}", drImpuesto("IdgImpuestos")))

                                            If Not drTraslados Is Nothing AndAlso drTraslados.Count > 0 Then
                                                ' Every matching Traslados row writes into the same
                                                ' Tras_ fields. With several transfers, the last row
                                                ' processed decides Tras_Base, Tras_Impuesto,
                                                ' Tras_TipoFactor, Tras_TasaoCuota and Tras_Importe.
                                                For Each drConceptoTras As DataRow In drTraslados

                                                    ' Empty Base, TasaoCuota and Importe cells become 0,
                                                    ' and non-empty text is converted on assignment.
                                                    If ds.Tables("Traslados").Columns.Contains("Base") Then o_Concepto.Tras_Base = If(drConceptoTras("Base").ToString = String.Empty, 0I, drConceptoTras("Base").ToString)

                                                    blnValid = ds.Tables("Traslados").Columns.Contains("Impuesto")
                                                    If blnValid.ToString Then o_Concepto.Tras_Impuesto = drConceptoTras("Impuesto").ToString

                                                    blnValid = ds.Tables("Traslados").Columns.Contains("TipoFactor")
                                                    If blnValid.ToString Then o_Concepto.Tras_TipoFactor = drConceptoTras("TipoFactor").ToString

                                                    blnValid = ds.Tables("Traslados").Columns.Contains("TasaoCuota")
                                                    If blnValid.ToString Then o_Concepto.Tras_TasaoCuota = If(drConceptoTras("TasaoCuota").ToString = String.Empty, 0I, drConceptoTras("TasaoCuota").ToString)

                                                    blnValid = ds.Tables("Traslados").Columns.Contains("Importe")
                                                    If blnValid.ToString Then
                                                        o_Concepto.Tras_Importe = If(drConceptoTras("Importe").ToString = String.Empty, 0I, drConceptoTras("Importe").ToString)
                                                        If drConceptoTras("Impuesto") IsNot DBNull.Value Then
                                                            ' Impuesto is matched as a code or as a name: "002"
                                                            ' or "IVA" fills Tras_Iva, "003" or "IEPS" fills
                                                            ' Tras_IEPS, and any other value sets neither. An
                                                            ' IVA row and an IEPS row on the same concept
                                                            ' therefore fill both fields, while the shared Tras_
                                                            ' fields still hold only the last row.
                                                            Select Case drConceptoTras("Impuesto")
                                                                Case "002", "IVA"
                                                                    ' A DBNull Importe gives 0; otherwise the raw cell
                                                                    ' value is assigned.
                                                                    o_Concepto.Tras_Iva = If(drConceptoTras("Importe") IsNot DBNull.Value, drConceptoTras("Importe"), 0I)
                                                                Case "003", "IEPS"
                                                                    o_Concepto.Tras_IEPS = If(drConceptoTras("Importe") IsNot DBNull.Value, drConceptoTras("Importe"), 0I)
                                                            End Select
                                                        End If

                                                    End If

                                                Next

                                            End If

                                        Next

                                    End If

                                End If


                            Next
                        End If


                        If ds.Tables.Contains("Retenciones") AndAlso ds.Tables("Retenciones").Rows.Count > 0 Then
                            For Each drConceptoImp As DataRow In drConIm
                                ' Retentions are found in the Retenciones table with the same
                                ' IdgMaestraImpuesto = IdgConcepto filter. Each match's
                                ' IdgRetenciones then selects Retencion rows by
                                ' IdgMaestraRetencion.
                                Dim drRetenciones() As DataRow = ds.Tables("Retenciones").Select(String.Format("IdgMaestraImpuesto = {0}", drConceptoImp("IdgConcepto")))

                                If Not drRetenciones Is Nothing AndAlso drRetenciones.Count > 0 Then

                                    If ds.Tables.Contains("Retencion") AndAlso ds.Tables("Retencion").Rows.Count > 0 Then
                                        For Each drRetencionesRow As DataRow In drRetenciones
                                            Dim drRetencion() As DataRow = ds.Tables("Retencion").Select(String.Format("IdgMaestraRetencion = {0}", drRetencionesRow("IdgRetenciones")))

                                            If Not drRetencion Is Nothing AndAlso drRetencion.Count > 0 Then
                                                ' As with transfers, each Retencion row overwrites
                                                ' the Ret_ fields, so the last row wins. Empty Base,
                                                ' TasaoCuota and Importe cells become 0.
                                                For Each drConceptoRet As DataRow In drRetencion

                                                    blnValid = ds.Tables("Retencion").Columns.Contains("Base")
                                                    If blnValid.ToString Then o_Concepto.Ret_Base = If(drConceptoRet("Base").ToString = String.Empty, 0I, drConceptoRet("Base").ToString)

                                                    blnValid = ds.Tables("Retencion").Columns.Contains("Impuesto")
                                                    If blnValid.ToString Then o_Concepto.Ret_Impuesto = drConceptoRet("Impuesto").ToString

                                                    blnValid = ds.Tables("Retencion").Columns.Contains("TipoFactor")
                                                    If blnValid.ToString Then o_Concepto.Ret_TipoFactor = drConceptoRet("TipoFactor").ToString

                                                    blnValid = ds.Tables("Retencion").Columns.Contains("TasaoCuota")
                                                    If blnValid.ToString Then o_Concepto.Ret_TasaoCuota = If(drConceptoRet("TasaoCuota").ToString = String.Empty, 0I, drConceptoRet("TasaoCuota").ToString)

                                                    blnValid = ds.Tables("Retencion").Columns.Contains("Importe")
                                                    If blnValid.ToString Then o_Concepto.Ret_Importe = If(drConceptoRet("Importe").ToString = String.Empty, 0I, drConceptoRet("Importe").ToString)

                                                Next

                                            End If

                                        Next


                                    End If

                                End If

                            Next

                        End If

                    End If

                End If
                '#######################################################################
                Conceptos.Add(o_Concepto)
            Next

            Return Conceptos
        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrio un error al recuperar los conceptos:{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Fills gComprobanteInfo, or a new instance when Nothing is passed, from the CFDI file at
    ''' FullFileName, returns it and stores Id as IdgMaestra. Exceptions are rethrown with Throw ex,
    ''' which restarts their stack trace at this method.
    ''' </summary>
    Public Shared Function CreategComprobanteObject(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As Entity.CLS_gComprobanteInfo
        Try
            Dim o_CLS_ComprobanteInfo As New CLS_ComprobanteInfo

            'ELIMINAMOS EL NODO DE ADDENDA 
            o_CLS_ComprobanteInfo.CFDXML = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace("cfdi:cfdi", "cfdi").Replace("cfdi:Complemento>", "Complemento>")
            Dim o_CLS_AddendaBAL As New Facturak.BusinessLayer.CLS_AddendaBAL
            o_CLS_AddendaBAL.RemoveAddendaNode(o_CLS_ComprobanteInfo)

            Dim o_CLS_IoXMLBAL As New CLS_IoXMLBAL
            o_CLS_IoXMLBAL.RemoveComplementosNode(o_CLS_ComprobanteInfo)

            Dim sr As New StringReader(o_CLS_ComprobanteInfo.CFDXML)
            If gComprobanteInfo Is Nothing Then gComprobanteInfo = New Entity.CLS_gComprobanteInfo

            Dim ds As New DataSet
            ' The DataSet is built from the edited text, while the typed Comprobante below is
            ' loaded from the file on disk. The two views can therefore differ in the nodes
            ' removed above.
            ds.ReadXml(sr)

            '############ NUEVO CODIGO DE OBTENCION DE DATOS
            Dim comp As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(FullFileName)
            Dim Conceptos As New List(Of Entity.CLS_gComprobanteDetalleInfo)
            Dim o_concepto As CLS_gComprobanteDetalleInfo

            ' This keeps Serie from ever being Nothing in the result.
            If comp.serie Is Nothing Then comp.serie = String.Empty

            '*******Agregado al 18 de Octubre
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If
            With gComprobanteInfo
                .CondicionesDePago = comp.condicionesDePago
                .Descuento = Convert.ToDouble(comp.descuento)
                ' The issuer's DomicilioFiscal and the receiver's Domicilio below are optional and
                ' are read only when present.
                If comp.Emisor.DomicilioFiscal IsNot Nothing Then
                    .EmisorCalle = comp.Emisor.DomicilioFiscal.calle
                    .EmisorCodigoPostal = comp.Emisor.DomicilioFiscal.codigoPostal
                    .EmisorColonia = comp.Emisor.DomicilioFiscal.colonia
                    .EmisorEstado = comp.Emisor.DomicilioFiscal.estado
                    .EmisorMunicipio = comp.Emisor.DomicilioFiscal.municipio
                    .EmisorNoExterior = comp.Emisor.DomicilioFiscal.noExterior
                    .EmisorPais = comp.Emisor.DomicilioFiscal.pais
                End If
                .EmisorRazonSocial = comp.Emisor.nombre
                .EmisorRFC = comp.Emisor.rfc
                .InvoiceDate = comp.fecha
                .FechaTimbrado = ds.Tables("cfdi:Comprobante").Rows(0).Item("fechaTimbrado").ToString
                .Folio = comp.folio
                .FormaDePago = comp.formaDePago
                .IdgMaestra = Id 'Se utiliza para relacionar la tabla maestra con la tabla detalle de cfds
                ' Only the IVA transfers are added to Iva. With no transfers, Iva keeps whatever
                ' value it already had.
                If Not comp.Impuestos.Traslados.Count <= 0 Then .Iva = 0
                For Each Traslado As cfdv3_2.ComprobanteImpuestosTraslado In comp.Impuestos.Traslados
                    ' Worked example: transfers of IVA 16.00, IVA 8.00 and IEPS 5.00 give Iva =
                    ' 24, and the IEPS amount is not stored on the header.
                    If Traslado.impuesto = cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then .Iva += Convert.ToDouble(Traslado.importe)
                Next
                .NoCertificadoSAT = ds.Tables("cfdi:Comprobante").Rows(0).Item("noCertificadoSAT").ToString
                If comp.Receptor.Domicilio IsNot Nothing Then
                    .ReceptorCalle = comp.Receptor.Domicilio.calle
                    .ReceptorCodigoPostal = comp.Receptor.Domicilio.codigoPostal
                    .ReceptorColonia = comp.Receptor.Domicilio.colonia
                    .ReceptorEstado = comp.Receptor.Domicilio.estado
                    .ReceptorMunicipio = comp.Receptor.Domicilio.municipio
                    .ReceptorNoExterior = comp.Receptor.Domicilio.noExterior
                    .ReceptorPais = comp.Receptor.Domicilio.pais
                End If
                .ReceptorRazonSocial = comp.Receptor.nombre
                .ReceptorRFC = comp.Receptor.rfc
                .SelloCFD = ds.Tables("cfdi:Comprobante").Rows(0).Item("sello").ToString
                .SelloSAT = ds.Tables("cfdi:Comprobante").Rows(0).Item("SelloSAT").ToString
                .Serie = comp.serie
                .Subtotal = Convert.ToDouble(comp.subTotal)
                .Total = Convert.ToDouble(comp.total)
                .UUID = ds.Tables("cfdi:Comprobante").Rows(0).Item("UUID").ToString


                '###### CREAMOS EL DETALLE DEL COMPROBANTE
                For Each drConceptos As DataRow In ds.Tables("Concepto").Rows
                    o_concepto = New CLS_gComprobanteDetalleInfo
                    Dim blnValid As Boolean

                    '0.Obtiene el ID Concepto
                    blnValid = ds.Tables("Concepto").Columns.Contains("noIdentificacion")
                    If blnValid.ToString Then o_concepto.NoIdentificacion = drConceptos("noIdentificacion").ToString

                    '1.Obtiene la Cantidad
                    blnValid = ds.Tables("Concepto").Columns.Contains("Cantidad")
                    If blnValid.ToString Then o_concepto.Cantidad = Double.Parse(drConceptos("Cantidad").ToString, CultureInfo.InvariantCulture)

                    '2.Obtiene la Descripcion
                    blnValid = ds.Tables("Concepto").Columns.Contains("Descripcion")
                    If blnValid.ToString Then o_concepto.Descripcion = drConceptos("Descripcion").ToString

                    '3.Obtiene el Importe
                    blnValid = ds.Tables("Concepto").Columns.Contains("Importe")
                    If blnValid.ToString Then o_concepto.Importe = Double.Parse(drConceptos("Importe").ToString, CultureInfo.InvariantCulture)

                    '4.Obtiene la Unidad
                    blnValid = ds.Tables("Concepto").Columns.Contains("Unidad")
                    If blnValid.ToString Then o_concepto.Unidad = drConceptos("Unidad").ToString

                    'Obtiene el valor unitario **GASTOS**
                    blnValid = ds.Tables("Concepto").Columns.Contains("ValorUnitario")
                    If blnValid.ToString Then o_concepto.valorUnitario = Double.Parse(drConceptos("ValorUnitario").ToString, CultureInfo.InvariantCulture)

                    'los datos de impuestos
                    o_concepto.Tras_Base = 0
                    o_concepto.Tras_Impuesto = String.Empty
                    o_concepto.Tras_TipoFactor = String.Empty
                    o_concepto.Tras_TasaoCuota = 0
                    o_concepto.Tras_Importe = 0

                    o_concepto.Ret_Base = 0
                    o_concepto.Ret_Impuesto = String.Empty
                    o_concepto.Ret_TipoFactor = String.Empty
                    o_concepto.Ret_TasaoCuota = 0
                    o_concepto.Ret_Importe = 0

                    'Agrego el concepto al detalle de facturas
                    Conceptos.Add(o_concepto)
                Next

                ' The new list replaces any Detail the passed-in object already had.
                .Detalle = Conceptos
            End With
            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
End Namespace
