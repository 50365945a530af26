' Builds CLS_gComprobanteInfo summaries of CFDI 3.3 invoices and strips payment detail out of
' invoice XML. CreategComprobanteObject3_3 combines an already populated Comprobante object with a
' DataSet read from the same file's text after RemoveAddendaNode and RemoveComplementosNode have
' run. It takes stamp data from the TimbreFiscalDigital table and per-concept taxes by following
' the parent-child _Id columns that ReadXml generates. The Id-and-string overload writes the XML
' to a uniquely named cache file, passes that path to the path-and-Id overload and deletes the
' file afterwards. The gMaestraInfo overload builds a one-line summary from stored header values,
' and ConservarPagos rewrites CFDXML in place.
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Security.Cryptography.X509Certificates
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.Enum
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Globalization

Namespace Business
Partial Public Class CLS_IoXMLBAL
    ''' <summary>
    ''' Header fields come from the typed Comprobante argument, while stamp fields and concept lines
    ''' come from the DataSet. A Nothing gComprobanteInfo is replaced by a new instance, otherwise
    ''' the caller's object is filled and returned. Any failure is rethrown to the caller.
    ''' </summary>
    Public Shared Function CreategComprobanteObject3_3(gComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo, Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante, FullFileName As String) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Try
            Dim ComprobanteInfo As New CLS_ComprobanteInfo()
            ' Escaped markup becomes real tags before the node removals and the DataSet read, so
            ' "&lt;Addenda&gt;" is seen as an element. ComprobanteInfo exists only to carry this
            ' text through RemoveAddendaNode and RemoveComplementosNode.
            ComprobanteInfo.CFDXML = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace("&lt;", "<").Replace("&gt;", ">")
            Dim objAddendaBal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_AddendaBAL
            objAddendaBal.RemoveAddendaNode(ComprobanteInfo)
            Dim CLS_IoXMLBAL As New CLS_IoXMLBAL
            CLS_IoXMLBAL.RemoveComplementosNode(ComprobanteInfo)
            ' Both the first read and the retry parse the XML as it stands after the two removals,
            ' not the raw file.
            Dim xmlReader As New StringReader(ComprobanteInfo.CFDXML)
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo()
            End If
            Dim xmlDataSet As New DataSet()

            ' A failed ReadXml leaves the StringReader partly consumed and the DataSet partly
            ' filled, so the retry builds both anew. During the retry, Tables_CollectionChanging
            ' receives each table added, and cont is reset to 0 first. A second failure is not
            ' caught here and reaches the outer Catch.
            Try
                xmlDataSet = New DataSet
                xmlDataSet.ReadXml(xmlReader)
            Catch ex As Exception
                cont = 0
                xmlReader = New StringReader(ComprobanteInfo.CFDXML)
                xmlDataSet = New DataSet
                AddHandler xmlDataSet.Tables.CollectionChanging, AddressOf Tables_CollectionChanging
                xmlDataSet.ReadXml(xmlReader)
            End Try
            ' With this line, a missing Serie reaches .Serie as an empty string rather than
            ' Nothing.
            Comprobante.Serie = CStr(IIf(Comprobante.Serie IsNot Nothing, Comprobante.Serie, String.Empty))
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo()
            End If
            With gComprobanteInfo
                .CondicionesDePago = Comprobante.CondicionesDePago
                .Descuento = Comprobante.Descuento
                .EmisorRazonSocial = Comprobante.Emisor.Nombre
                .EmisorRFC = Comprobante.Emisor.Rfc
                .InvoiceDate = Comprobante.Fecha
                ' The DataSet must hold a TimbreFiscalDigital table with at least one row, or this
                ' line and the others that read it throw. Only row 0 is used.
                .FechaTimbrado = xmlDataSet.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado").ToString
                .Folio = Comprobante.Folio
                .FormaDePago = Comprobante.FormaPago
                .IdgMaestra = 0
                ' Only the IVA transfers (Impuesto "002") are added to Iva. Comprobante.Impuestos
                ' must not be Nothing. With IEPS 8.00 followed by IVA 160.00, Iva becomes 160.00.
                If Comprobante.Impuestos.Traslados.Count > 0 Then
                    ' Iva is reset only when transfers exist. With an empty Traslados list, Iva
                    ' keeps whatever value the passed-in object already had.
                    .Iva = 0
                    For Each Traslado As ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                        If Traslado.Impuesto = "002" Then .Iva += Traslado.Importe
                    Next
                End If
                .NoCertificadoSAT = xmlDataSet.Tables("TimbreFiscalDigital").Rows(0)("NoCertificadoSAT").ToString
                .Confirmacion = Comprobante.Confirmacion
                ' Comprobante.CfdiRelacionados must not be Nothing here.
                .CfdiRelacionadoTipoRelacion = Comprobante.CfdiRelacionados.TipoRelacion
                ' Count1 is an Object, so the comparison and arithmetic below are late-bound.
                Dim Count1 As Object = Comprobante.CfdiRelacionados.CfdiRelacionado.Count
                If Count1 > 0 Then
                    Dim CfdiRelacionadoUUID As String = String.Empty
                    For i As Integer = 0 To Count1 - 1
                        ' The "uuid:" prefix is stripped and a comma goes between entries but not
                        ' after the last. For two entries "uuid:A" and "B", the result is "A,B".
                        CfdiRelacionadoUUID += Comprobante.CfdiRelacionados.CfdiRelacionado(i).UUID.Replace("uuid:", String.Empty) + IIf(i < Count1 - 1, ",", String.Empty)
                    Next
                    .CfdiRelacionadoUUID = CfdiRelacionadoUUID
                End If
                .ReceptorRazonSocial = Comprobante.Receptor.Nombre
                .ReceptorRFC = Comprobante.Receptor.Rfc
                .ReceptorResidenciafiscal = Comprobante.Receptor.ResidenciaFiscal
                .ReceptorNumregidtrib = Comprobante.Receptor.NumRegIdTrib
                .ReceptorUsoCFDI = Comprobante.Receptor.UsoCFDI
                .SelloCFD = xmlDataSet.Tables("TimbreFiscalDigital").Rows(0)("SelloCFD").ToString
                .SelloSAT = xmlDataSet.Tables("TimbreFiscalDigital").Rows(0)("SelloSAT").ToString
                .Serie = Comprobante.Serie
                .Subtotal = Comprobante.SubTotal
                .Total = Comprobante.Total
                .UUID = xmlDataSet.Tables("TimbreFiscalDigital").Rows(0)("UUID").ToString

                ' Obtenemos los detalles
                If xmlDataSet.Tables.Contains("Concepto") Then
                    Dim lstDetalles As New List(Of CLS_gComprobanteDetalleInfo)
                    ' -- Recorremos los conceptos del comprobante
                    For Each drConceptoRow As DataRow In xmlDataSet.Tables("Concepto").Rows
                        Dim gComprobanteDetalle As New CLS_gComprobanteDetalleInfo()
                        Dim hasColumn As Boolean
                        ' Each column test is per table, not per row. When a column is absent, the
                        ' matching detail property keeps the default of the new
                        ' CLS_gComprobanteDetalleInfo.
                        hasColumn = xmlDataSet.Tables("Concepto").Columns.Contains("noIdentificacion")
                        If hasColumn Then
                            gComprobanteDetalle.NoIdentificacion = drConceptoRow("noIdentificacion").ToString()
                        End If

                        hasColumn = xmlDataSet.Tables("Concepto").Columns.Contains("cantidad")
                        If hasColumn Then
                            ' When the column exists but this row lacks the attribute, the value
                            ' is DBNull, ToString gives an empty string and Double.Parse throws. The
                            ' same holds for importe and valorUnitario.
                            gComprobanteDetalle.Cantidad = Double.Parse(drConceptoRow("cantidad").ToString(), CultureInfo.InvariantCulture)
                        End If

                        hasColumn = xmlDataSet.Tables("Concepto").Columns.Contains("descripcion")
                        If hasColumn Then
                            gComprobanteDetalle.Descripcion = drConceptoRow("descripcion").ToString()
                        End If

                        hasColumn = xmlDataSet.Tables("Concepto").Columns.Contains("importe")
                        If hasColumn Then
                            gComprobanteDetalle.Importe = Double.Parse(drConceptoRow("importe").ToString(), CultureInfo.InvariantCulture)
                        End If

                        hasColumn = xmlDataSet.Tables("Concepto").Columns.Contains("unidad")
                        If hasColumn Then
                            gComprobanteDetalle.Unidad = drConceptoRow("unidad").ToString()
                        End If

                        hasColumn = xmlDataSet.Tables("Concepto").Columns.Contains("valorUnitario")
                        If hasColumn Then
                            gComprobanteDetalle.valorUnitario = Double.Parse(drConceptoRow("valorUnitario").ToString(), CultureInfo.InvariantCulture)
                        End If

                        hasColumn = xmlDataSet.Tables("Concepto").Columns.Contains("ClaveProdServ")
                        If hasColumn Then
                            gComprobanteDetalle.ClaveProdServ = drConceptoRow("ClaveProdServ").ToString()
                        End If

                        hasColumn = xmlDataSet.Tables("Concepto").Columns.Contains("ClaveUnidad")
                        If hasColumn Then
                            gComprobanteDetalle.ClaveUnidad = drConceptoRow("ClaveUnidad").ToString()
                        End If

                        hasColumn = xmlDataSet.Tables("Concepto").Columns.Contains("Descuento")
                        If hasColumn Then
                            ' An empty Descuento becomes 0. Otherwise the text, such as "12.50",
                            ' is converted implicitly to the property's type.
                            gComprobanteDetalle.DescuentoC = IIf(drConceptoRow("Descuento").ToString() = String.Empty, 0, drConceptoRow("Descuento").ToString())
                        End If

                        ' -- Si existen impuestos ligados al concepto
                        If Not xmlDataSet Is Nothing Then
                            If (xmlDataSet.Tables.Contains("ConceptoImpuestos") AndAlso xmlDataSet.Tables("ConceptoImpuestos").Rows.Count > 0) Then
                                Dim dtConceptoImpuestos As DataTable = xmlDataSet.Tables("ConceptoImpuestos")
                                If dtConceptoImpuestos.Columns.Contains("Concepto_Id") Then
                                    ' ReadXml links nested elements through generated _Id columns.
                                    ' The impuestos rows of this concept are those whose
                                    ' Concepto_Id equals the concept row's own Concepto_Id.
                                    Dim drConceptos As DataRow() = dtConceptoImpuestos.[Select](String.Format("Concepto_Id = '{0}'", drConceptoRow("Concepto_Id").ToString()))
                                    If drConceptos IsNot Nothing AndAlso drConceptos.Length > 0 Then
                                        ' -- Recorremos los impuestos
                                        For Each drConcepto As DataRow In drConceptos
                                            ' -- Si tiene tablas traslados
                                            If (Not xmlDataSet Is Nothing AndAlso xmlDataSet.Tables.Contains("Traslados") AndAlso xmlDataSet.Tables("Traslados").Rows.Count > 0) Then
                                                ' The chain runs ConceptoImpuestos to Traslados by
                                                ' ConceptoImpuestos_Id, then Traslados to each
                                                ' Traslado by Traslados_Id.
                                                Dim drTraslados As DataRow() = xmlDataSet.Tables("Traslados").[Select](String.Format("ConceptoImpuestos_Id = '{0}'", drConcepto("ConceptoImpuestos_Id").ToString()))
                                                If drTraslados IsNot Nothing AndAlso drTraslados.Length > 0 Then
                                                    For Each drTrasladosRow As DataRow In drTraslados
                                                        Dim drTrasladoRows As DataRow() = xmlDataSet.Tables("Traslado").[Select](String.Format("Traslados_Id = '{0}'", drTrasladosRow("Traslados_Id").ToString()))
                                                        If drTrasladoRows IsNot Nothing AndAlso drTrasladoRows.Length > 0 Then
                                                            ' Every matching Traslado overwrites the Tras_
                                                            ' fields, so the last row's values remain. Tras_Iva
                                                            ' and Tras_IEPS each keep the last row of their own
                                                            ' tax. For an IVA transfer of 16 followed by an IEPS
                                                            ' transfer of 8, Tras_Impuesto ends as "003",
                                                            ' Tras_Importe as 8, Tras_Iva as 16 and Tras_IEPS as
                                                            ' 8.
                                                            For Each drTraslado As DataRow In drTrasladoRows
                                                                ' Base, Impuesto and TipoFactor are only checked for
                                                                ' DBNull. TasaOCuota and Importe also need
                                                                ' Columns.Contains, because ReadXml creates a column
                                                                ' only when some Traslado in the document carries
                                                                ' that attribute.
                                                                If Not IsDBNull(drTraslado("Base")) Then
                                                                    gComprobanteDetalle.Tras_Base = If(drTraslado("Base").ToString() = String.Empty, 0, drTraslado("Base").ToString())
                                                                End If
                                                                If Not IsDBNull(drTraslado("Impuesto")) Then
                                                                    gComprobanteDetalle.Tras_Impuesto = drTraslado("Impuesto").ToString()
                                                                End If
                                                                If Not IsDBNull(drTraslado("TipoFactor")) Then
                                                                    gComprobanteDetalle.Tras_TipoFactor = drTraslado("TipoFactor").ToString()
                                                                End If
                                                                If xmlDataSet.Tables("Traslado").Columns.Contains("TasaOCuota") AndAlso Not IsDBNull(drTraslado("TasaOCuota")) Then
                                                                    gComprobanteDetalle.Tras_TasaoCuota = If(drTraslado("TasaOCuota").ToString() = String.Empty, 0, drTraslado("TasaOCuota").ToString())
                                                                End If

                                                                If xmlDataSet.Tables("Traslado").Columns.Contains("Importe") AndAlso Not IsDBNull(drTraslado("Importe")) Then
                                                                    gComprobanteDetalle.Tras_Importe = If(drTraslado("Importe").ToString() = String.Empty, 0, drTraslado("Importe").ToString())
                                                                    If Not IsDBNull(drTraslado("Impuesto")) Then
                                                                        Dim dato As [Object] = drTraslado("Impuesto")
                                                                        ' dato is an Object compared late-bound. Both the
                                                                        ' catalog code and the tax name are accepted, so
                                                                        ' "002" and "IVA" both count as IVA.
                                                                        If dato = "002" OrElse dato = "IVA" Then
                                                                            ' The IIf fallback of 0 is never taken here, because
                                                                            ' the enclosing If already excludes DBNull Importe.
                                                                            gComprobanteDetalle.Tras_Iva = IIf(Not IsDBNull(drTraslado("Importe")), drTraslado("Importe"), 0)
                                                                        ElseIf dato = "003" OrElse dato = "IEPS" Then
                                                                            gComprobanteDetalle.Tras_IEPS = IIf(Not IsDBNull(drTraslado("Importe")), drTraslado("Importe"), 0)
                                                                        End If
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    Next
                                                End If
                                            End If

                                            ' -- Si tiene tablas retenciones
                                            If (Not xmlDataSet Is Nothing AndAlso xmlDataSet.Tables.Contains("Retenciones") AndAlso xmlDataSet.Tables("Retenciones").Rows.Count > 0) Then
                                                ' Retenciones are reached the same way as Traslados,
                                                ' through ConceptoImpuestos_Id and then
                                                ' Retenciones_Id.
                                                Dim drRetenciones As DataRow() = xmlDataSet.Tables("Retenciones").[Select](String.Format("ConceptoImpuestos_Id = '{0}'", drConcepto("ConceptoImpuestos_Id").ToString()))
                                                If drRetenciones IsNot Nothing AndAlso drRetenciones.Length > 0 Then
                                                    For Each drRetencionesRow As DataRow In drRetenciones
                                                        Dim drRetencionRows As DataRow() = xmlDataSet.Tables("Retencion").[Select](String.Format("Retenciones_Id = '{0}'", drRetencionesRow("Retenciones_Id").ToString()))
                                                        If drRetencionRows IsNot Nothing AndAlso drRetencionRows.Length > 0 Then
                                                            ' As with transfers, each matching Retencion
                                                            ' overwrites the Ret_ fields, so only the last
                                                            ' withholding of the concept is kept.
                                                            For Each drRetencion As DataRow In drRetencionRows
                                                                If Not IsDBNull(drRetencion("Base")) Then
                                                                    gComprobanteDetalle.Ret_Base = If(drRetencion("Base").ToString() = String.Empty, 0, drRetencion("Base").ToString())
                                                                End If
                                                                If Not IsDBNull(drRetencion("Impuesto")) Then
                                                                    gComprobanteDetalle.Ret_Impuesto = drRetencion("Impuesto").ToString()
                                                                End If
                                                                If Not IsDBNull(drRetencion("TipoFactor")) Then
                                                                    gComprobanteDetalle.Ret_TipoFactor = drRetencion("TipoFactor").ToString()
                                                                End If
                                                                If xmlDataSet.Tables("Retencion").Columns.Contains("TasaOCuota") AndAlso Not IsDBNull(drRetencion("TasaOCuota")) Then
                                                                    gComprobanteDetalle.Ret_TasaoCuota = If(drRetencion("TasaOCuota").ToString() = String.Empty, 0, drRetencion("TasaOCuota").ToString())
                                                                End If

                                                                If xmlDataSet.Tables("Retencion").Columns.Contains("Importe") AndAlso Not IsDBNull(drRetencion("Importe")) Then
                                                                    gComprobanteDetalle.Ret_Importe = If(drRetencion("Importe").ToString() = String.Empty, 0, drRetencion("Importe").ToString())
                                                                End If
                                                            Next
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        Next

                                    End If
                                End If
                            End If
                        End If

                        ' Every concept row yields one detail, whether or not taxes were found for
                        ' it.
                        lstDetalles.Add(gComprobanteDetalle)

                    Next
                    .Detalle = lstDetalles
                End If

            End With
            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' LoadXml throws on malformed input before any file is written. The document is then saved in
    ''' its parsed form for the path-based overload.
    ''' </summary>
    Public Shared Function CreategComprobanteObject(Id As Integer, xml As String) As CLS_gComprobanteInfo
        Dim xmlDocument As New XmlDocument()
        xmlDocument.LoadXml(xml)

        ' A new Guid names the file, so concurrent calls and processes do not share it.
        Dim FileName As String = Path.Combine(Directory.GetCurrentDirectory, String.Format("Cache/obj_{0}.xml", Guid.NewGuid()))
        xmlDocument.Save(FileName)

        Try
            ' The path-and-Id overload does the actual parsing. The Save above sits outside the
            ' Try, so a failed save leaves no file for the Finally to find.
            Return CreategComprobanteObject(FileName, Id)
        Finally
            ' The temporary file is deleted whether the overload returns or throws.
            If File.Exists(FileName) Then File.Delete(FileName)
        End Try
    End Function

    ''' <summary>
    ''' Builds a summary without any XML: header values come from gMaestraInfo, which must not be
    ''' Nothing, and Id becomes IdgMaestra. Descuento and Iva are forced to 0.
    ''' </summary>
    Public Shared Function CreategComprobanteObject(gComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo, gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, Id As Integer) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Try
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo()
            End If

            gComprobanteInfo.Descuento = 0.0
            gComprobanteInfo.EmisorRazonSocial = gMaestraInfo.RazonSocialEmisor
            gComprobanteInfo.EmisorRFC = gMaestraInfo.RFCEmisor
            gComprobanteInfo.InvoiceDate = gMaestraInfo.FechaFacturacion
            gComprobanteInfo.FechaTimbrado = gMaestraInfo.FechaTimbrado
            gComprobanteInfo.IdgMaestra = Id
            gComprobanteInfo.Iva = 0.0
            gComprobanteInfo.ReceptorRazonSocial = gMaestraInfo.RazonSocialReceptor
            gComprobanteInfo.ReceptorRFC = gMaestraInfo.RFCReceptor
            gComprobanteInfo.Subtotal = gMaestraInfo.Subtotal
            gComprobanteInfo.Total = gMaestraInfo.Total
            gComprobanteInfo.UUID = gMaestraInfo.uuid

            ' The invoice is represented as one line: quantity 1 at a unit value equal to
            ' Subtotal. For a Subtotal of 1000, the line is 1 × 1000 with Importe 1000.
            Dim gComprobanteDetalle As New CLS_gComprobanteDetalleInfo()
            gComprobanteDetalle.NoIdentificacion = "00001"
            gComprobanteDetalle.Cantidad = 1.0
            gComprobanteDetalle.Descripcion = "refactura"
            gComprobanteDetalle.Importe = gMaestraInfo.Subtotal
            gComprobanteDetalle.Unidad = "pieza"
            gComprobanteDetalle.valorUnitario = gMaestraInfo.Subtotal

            ' An existing Detalle list is kept and the line is appended to it. Calling twice with
            ' the same object therefore yields two lines.
            If gComprobanteInfo.Detalle Is Nothing Then
                gComprobanteInfo.Detalle = New List(Of CLS_gComprobanteDetalleInfo)()
            End If

            gComprobanteInfo.Detalle.Add(gComprobanteDetalle)

            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' CFDXML is rewritten in place, and the Boolean tells the caller whether a PP or pagof node
    ''' was met. True means the method stopped at that node and left CFDXML unchanged.
    ''' </summary>
    Public Function ConservarPagos(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Dim borroPago As Boolean = False

        Try

            If ComprobanteInfo IsNot Nothing AndAlso (Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML)) Then
                Dim xmlCfdoc As New XmlDocument()

                ' Se carga el xml del cfdi
                xmlCfdoc.LoadXml(ComprobanteInfo.CFDXML)

                ' Hacemos la referencia al nodo raiz
                Dim root As System.Xml.XmlElement = xmlCfdoc.DocumentElement

                ' Despite the name, this is the document element itself. The loops below look only
                ' at its direct children and their descendants.
                Dim rootComplementoNode As XmlNode = root

                Dim childNode As XmlNode

                If rootComplementoNode IsNot Nothing Then
                    ' Recorremos los nodos hijos
                    For Each childNode In rootComplementoNode.ChildNodes
                        ' Evaluamos que el nodo contenga la palabra pagos
                        If InStr(childNode.Name.ToString().ToUpper(), "Pagos".ToUpper()) > 0 Then
                            If childNode.HasChildNodes Then
                                ' Recorremos los nodos hijos de pagos

                                For Each node As XmlNode In childNode.ChildNodes.Cast(Of XmlNode)().ToList()
                                    ' Evaluamos que contenga la palabra PP o pago fisico
                                    If InStr(node.Name.ToString().ToUpper(), "PP".ToUpper()) > 0 _
                                        Or InStr(node.Name.ToString().ToUpper(), "pagof".ToUpper()) > 0 Then

                                        ' The return skips the write-back at the end. Any children
                                        ' already removed from the in-memory document are
                                        ' discarded, and CFDXML keeps its original text.
                                        borroPago = True
                                        Return borroPago
                                    Else
                                        'Si no contiene la palabra PP ó pagof osea es un Pago y se borra
                                        childNode.RemoveChild(node)
                                    End If
                                Next
                            End If
                        End If

                        ' Applies only to a child whose name contains "pago10:Pagos" and that
                        ' still has children after the block above. From each pago10:Pago under
                        ' it, every pago10:DoctoRelacionado is removed.
                        If (InStr(childNode.Name.ToString().ToUpper(), "pago10:Pagos".ToUpper()) > 0) AndAlso (childNode.HasChildNodes) Then

                            For Each interiorPagosRecorrido As XmlNode In childNode.ChildNodes

                                If InStr(interiorPagosRecorrido.Name.ToString().ToUpper(), "pago10:Pago".ToUpper()) > 0 Then

                                    For Each nodoPago As XmlNode In interiorPagosRecorrido.ChildNodes.Cast(Of XmlNode)().ToList()

                                        If InStr(nodoPago.Name.ToString().ToUpper(), "pago10:DoctoRelacionado".ToUpper()) > 0 Then
                                            interiorPagosRecorrido.RemoveChild(nodoPago)
                                        End If

                                    Next

                                End If

                            Next

                        End If
                    Next
                Else
                    ' This is reached only when the loaded document has no document element.
                    Throw New Exception("No existe el nodo Complemento en el XML.")
                End If
                ' Para guardar el xml y retornar la cadena
                Dim stringWriter As New StringWriter
                Dim xmlTextWriter As New XmlTextWriter(stringWriter)
                xmlCfdoc.WriteTo(xmlTextWriter)

                ' Se asignan los cambios al objeto del comprobante
                ComprobanteInfo.CFDXML = stringWriter.ToString

            Else
                ' A Nothing comprobante or an empty CFDXML is turned into an exception, which the
                ' Catch below then wraps.
                Throw New Exception("El comprobante o el xml del mismo está vacío.")
            End If

        Catch ex As Exception
            ' Every failure, including the two explicit throws above, is printed to the console
            ' and rethrown as a new Exception. The new exception carries the prefixed message text
            ' but not the original exception.
            Dim exMessage As String = String.Format("Error al remover los pagos del xml. {0}", ex.Message)
            Console.WriteLine(exMessage)
            Throw New Exception(exMessage)
        End Try

        ' False means no PP or pagof node was found and CFDXML now holds the edited XML.
        Return borroPago

    End Function
End Class
End Namespace
