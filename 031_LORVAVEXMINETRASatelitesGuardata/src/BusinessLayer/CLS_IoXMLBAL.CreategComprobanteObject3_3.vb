' Builds CLS_gComprobanteInfo invoice objects from CFDI XML, and trims complement nodes out of
' CFDI text. CreategComprobanteObject3_3 takes a file path and an already deserialized
' Comprobante. Header fields are copied from the Comprobante. Stamp data, per-concept lines and
' taxes come from a DataSet inferred from the file's text after two removal steps have edited it.
' The shared overload that takes a raw XML string writes it to a temporary file and hands the path
' to another overload. The overload that takes a CLS_gMaestraInfo builds the object from stored
' master values with one placeholder line. ConservarPagos leaves a CLS_ComprobanteInfo's CFDI text
' untouched and returns True when it finds a payment node; otherwise it strips complement children
' and concept complements, writes the result back and returns False.
Imports System
Imports System.IO
Imports System.Globalization
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Schema
Imports System.Object
Imports System.ComponentModel
Imports Ionic.Zip
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3
Imports System.Net.Mail
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Namespace BusinessLayer

    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' Comprobante must already hold the same invoice deserialized from FullFileName. Header
        ''' values are copied from it, while the stamp (UUID, seals, stamp date, SAT certificate)
        ''' and the per-concept lines and taxes are read from the file's text. Emisor, Receptor,
        ''' Impuestos and CfdiRelacionados are dereferenced directly, so each must be set or a
        ''' NullReferenceException ends the call. A gComprobanteInfo of Nothing gets a new instance;
        ''' otherwise its fields are overwritten in place and the same object is returned.
        ''' </summary>
        Public Function CreategComprobanteObject3_3(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante, ByVal FullFileName As String) As CLS_gComprobanteInfo
            Try
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ' ReadTextFile supplies the raw text. The two replacements turn the two-character
                ' sequences that a UTF-8 ü or Ü becomes, when its bytes are read one character per
                ' byte, back into those letters before any parsing.
                ComprobanteInfo.CFDXML = ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")

                ' Both removal calls work on ComprobanteInfo before the StringReader is built, so
                ' the DataSet below is inferred from CFDXML as they leave it, not from the file as
                ' stored.
                RemoveAddendaNode(ComprobanteInfo)
                Dim CLS_IoXMLBAL As New CLS_IoXMLBAL
                CLS_IoXMLBAL.RemoveComplementosNode(ComprobanteInfo)
                Dim reader As New StringReader(ComprobanteInfo.CFDXML)
                If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo
                Dim _dsPrincipal As New Data.DataSet
                Dim _dt As Data.DataTable

                Try
                    _dsPrincipal = New Data.DataSet()
                    ' ReadXml infers one table per element name and, for nested elements, adds
                    ' <Parent>_Id columns linking child rows to their parent rows. The
                    ' Concepto_Id, Impuestos_Id, Traslados_Id and Retenciones_Id filters further
                    ' down rely on those columns.
                    _dsPrincipal.ReadXml(reader)

                Catch ex As Exception
                    cont = 0
                    ' The first reader has already been consumed, so a fresh StringReader and
                    ' DataSet are built. Before reading again, this second attempt resets cont and
                    ' hooks Tables_CollectionChanging to table additions. A failure here is not
                    ' caught locally and leaves through the outer Catch.
                    reader = New StringReader(ComprobanteInfo.CFDXML)
                    _dsPrincipal = New Data.DataSet()
                    AddHandler _dsPrincipal.Tables.CollectionChanging, New CollectionChangeEventHandler(AddressOf Tables_CollectionChanging)
                    _dsPrincipal.ReadXml(reader)
                End Try

                ' A file without a Serie gets an empty one.
                Comprobante.Serie = IIf(Not Comprobante.Serie Is Nothing, Comprobante.Serie, String.Empty)

                If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo()
                With gComprobanteInfo
                    .CondicionesDePago = Comprobante.CondicionesDePago
                    .Descuento = Comprobante.Descuento
                    .EmisorRazonSocial = Comprobante.Emisor.Nombre
                    .EmisorRFC = Comprobante.Emisor.Rfc
                    .InvoiceDate = Comprobante.Fecha
                    ' Every TimbreFiscalDigital lookup takes row 0 of that table, so a file
                    ' without a stamp fails here with an exception. CDate parses the attribute
                    ' text using the current culture's date rules.
                    .FechaTimbrado = CDate(_dsPrincipal.Tables("TimbreFiscalDigital").Rows(0).Item("FechaTimbrado").ToString())
                    .Folio = Comprobante.Folio
                    .FormaDePago = Comprobante.FormaPago
                    .IdgMaestra = 0
                    ' Only the IVA transfers (Impuesto "002") of the invoice are added to Iva. When
                    ' there are no transfers, Iva is left unchanged.
                    If Comprobante.Impuestos.Traslados.Count > 0 Then
                        .Iva = 0
                        For Each Traslado As Facturak.EntityObjects.cfdv3_3.ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                            If Traslado.Impuesto = "002" Then .Iva += Traslado.Importe
                        Next
                    End If
                    .NoCertificadoSAT = _dsPrincipal.Tables("TimbreFiscalDigital").Rows(0).Item("noCertificadoSAT").ToString()

                    .Confirmacion = Comprobante.Confirmacion
                    .CfdiRelacionadoTipoRelacion = Comprobante.CfdiRelacionados.TipoRelacion
                    ' Related UUIDs are stripped of line feeds and joined with commas. Two entries
                    ' "A" and "B" give "A,B", with no trailing comma because the separator is
                    ' skipped on the last index. With no related documents, CfdiRelacionadoUUID
                    ' keeps its previous value.
                    Dim count = Comprobante.CfdiRelacionados.CfdiRelacionado.Count
                    If count > 0 Then
                        Dim uuidsdocs As String = ""
                        For index = 0 To count - 1
                            uuidsdocs += Comprobante.CfdiRelacionados.CfdiRelacionado(index).UUID.Replace(vbLf, String.Empty) + IIf(index < count - 1, ",", "")
                        Next
                        .CfdiRelacionadoUUID = uuidsdocs
                    End If
                    .ReceptorRazonSocial = Comprobante.Receptor.Nombre
                    .ReceptorRFC = Comprobante.Receptor.Rfc
                    .ReceptorResidenciafiscal = Comprobante.Receptor.ResidenciaFiscal
                    .ReceptorNumregidtrib = Comprobante.Receptor.NumRegIdTrib
                    .ReceptorUsoCFDI = Comprobante.Receptor.UsoCFDI
                    .SelloCFD = _dsPrincipal.Tables("TimbreFiscalDigital").Rows(0).Item("SelloCFD").ToString()
                    .SelloSAT = _dsPrincipal.Tables("TimbreFiscalDigital").Rows(0).Item("SelloSAT").ToString()
                    .Serie = Comprobante.Serie
                    .Subtotal = Comprobante.SubTotal
                    .Total = Comprobante.Total
                    .UUID = _dsPrincipal.Tables("TimbreFiscalDigital").Rows(0).Item("UUID").ToString()

                    Dim concepto As String = String.Empty
                    Dim noIdentificacion As String = String.Empty
                    Dim descripcion As String = String.Empty




                    ' A Concepto table exists only when the XML had Concepto elements. Without it,
                    ' Detalle is not assigned and keeps whatever the caller's object already held.
                    If _dsPrincipal.Tables.Contains("Concepto") Then

                        Dim itemDetRows As New List(Of CLS_gComprobanteDetalleInfo)
                        ' Each Concepto row becomes one detail item, which is added to the list
                        ' whether or not any taxes are found for it.
                        For Each drConcepto As Data.DataRow In _dsPrincipal.Tables("Concepto").Rows
                            Dim item As New CLS_gComprobanteDetalleInfo

                            ' Columns.Contains(...).ToString gives "True" or "False", which the If
                            ' converts back to a Boolean. Each block therefore runs when at least
                            ' one Concepto in the file carried that attribute. A row lacking an
                            ' attribute that other rows have reads as DBNull, whose ToString is an
                            ' empty string.
                            If _dsPrincipal.Tables("Concepto").Columns.Contains("noIdentificacion").ToString Then
                                item.NoIdentificacion = drConcepto.Item("noIdentificacion").ToString
                            End If
                            If _dsPrincipal.Tables("Concepto").Columns.Contains("cantidad").ToString Then
                                ' Parsing uses the invariant culture, so "2.50" reads as 2.5
                                ' whatever the machine's locale. An empty value, from a Concepto
                                ' that omits cantidad while another has it, makes Double.Parse
                                ' throw and ends the whole call.
                                item.Cantidad = Double.Parse(drConcepto.Item("cantidad").ToString, CultureInfo.InvariantCulture)
                            End If
                            If _dsPrincipal.Tables("Concepto").Columns.Contains("descripcion").ToString Then
                                item.Descripcion = drConcepto.Item("descripcion").ToString
                            End If
                            If _dsPrincipal.Tables("Concepto").Columns.Contains("importe").ToString Then
                                item.Importe = Double.Parse(drConcepto.Item("importe").ToString, CultureInfo.InvariantCulture)
                            End If
                            If _dsPrincipal.Tables("Concepto").Columns.Contains("unidad").ToString Then
                                item.Unidad = drConcepto.Item("unidad").ToString
                            End If
                            If _dsPrincipal.Tables("Concepto").Columns.Contains("valorUnitario").ToString Then
                                item.valorUnitario = Double.Parse(drConcepto.Item("valorUnitario").ToString, CultureInfo.InvariantCulture)
                            End If
                            If _dsPrincipal.Tables("Concepto").Columns.Contains("ClaveProdServ").ToString Then
                                item.ClaveProdServ = drConcepto.Item("ClaveProdServ").ToString
                            End If
                            If _dsPrincipal.Tables("Concepto").Columns.Contains("ClaveUnidad").ToString Then
                                item.ClaveUnidad = drConcepto.Item("ClaveUnidad").ToString
                            End If

                            If _dsPrincipal.Tables("Concepto").Columns.Contains("Descuento").ToString Then
                                ' An absent or empty Descuento becomes 0; otherwise the attribute
                                ' text is assigned and converted to DescuentoC's type.
                                item.DescuentoC = IIf(drConcepto.Item("Descuento").ToString = "", 0, drConcepto.Item("Descuento").ToString)
                            End If

                            If Not _dsPrincipal Is Nothing Then
                                Dim drImpuestos() As Data.DataRow
                                Dim drTraslados() As Data.DataRow
                                Dim drTraslado() As Data.DataRow
                                If _dsPrincipal.Tables.Contains("Impuestos") Then
                                    If _dsPrincipal.Tables("Impuestos").Rows.Count > 0 Then
                                        _dt = _dsPrincipal.Tables("Impuestos")

                                        If _dt.Columns.Contains("Concepto_Id") Then
                                            ' Only the Impuestos rows whose Concepto_Id matches
                                            ' this concept are taken, so each item gets just its
                                            ' own taxes. The id goes into the filter expression
                                            ' unquoted because inferred _Id columns are integers.
                                            drImpuestos = _dt.Select(String.Format("Concepto_Id={0}", drConcepto.Item("Concepto_Id").ToString))

                                            If Not drImpuestos Is Nothing AndAlso drImpuestos.Length > 0 Then
                                                ' impuestoList collects one
                                                ' CLS_ImpuestoProducto_Info for each transfer and
                                                ' each withholding found under this concept's
                                                ' Impuestos rows. For each Impuestos row, its
                                                ' transfers are added before its withholdings.
                                                Dim impuestoList As New List(Of CLS_ImpuestoProducto_Info)
                                                For Each dr As Data.DataRow In drImpuestos
                                                    If Not _dsPrincipal Is Nothing Then
                                                        If _dsPrincipal.Tables.Contains("Traslados") Then
                                                            If _dsPrincipal.Tables("Traslados").Rows.Count > 0 Then
                                                                Dim _dtTraslados = _dsPrincipal.Tables("Traslados")
                                                                ' The chain Impuestos → Traslados → Traslado is
                                                                ' followed through Impuestos_Id and then
                                                                ' Traslados_Id, mirroring the element nesting. The
                                                                ' Traslado table and its Base, Impuesto and
                                                                ' TipoFactor columns must exist, or Tables and Item
                                                                ' throw.
                                                                drTraslados = _dtTraslados.Select(String.Format("Impuestos_Id={0}", dr.Item("Impuestos_Id").ToString))
                                                                If Not drTraslados Is Nothing AndAlso drTraslados.Length > 0 Then
                                                                    For Each _dr As Data.DataRow In drTraslados
                                                                        Dim _dtTraslado = _dsPrincipal.Tables("Traslado")
                                                                        drTraslado = _dtTraslado.Select(String.Format("Traslados_Id={0}", _dr.Item("Traslados_Id").ToString))

                                                                        If Not drTraslado Is Nothing AndAlso drTraslado.Length > 0 Then
                                                                            For Each _drTraslado As Data.DataRow In drTraslado
                                                                                ' The flat Tras_* fields on the item are overwritten
                                                                                ' by each Traslado in turn. Take an IVA transfer
                                                                                ' followed by an IEPS transfer: Tras_Base,
                                                                                ' Tras_Impuesto and Tras_Importe end with the IEPS
                                                                                ' values, while Tras_Iva and Tras_IEPS each keep
                                                                                ' their own amount. The full set survives only in
                                                                                ' impuestoList.
                                                                                If Not IsDBNull(_drTraslado.Item("Base")) Then
                                                                                    item.Tras_Base = If(_drTraslado.Item("Base").ToString = "", 0, _drTraslado.Item("Base").ToString)
                                                                                End If
                                                                                If Not IsDBNull(_drTraslado.Item("Impuesto")) Then
                                                                                    item.Tras_Impuesto = _drTraslado.Item("Impuesto").ToString
                                                                                End If
                                                                                If Not IsDBNull(_drTraslado.Item("TipoFactor")) Then
                                                                                    item.Tras_TipoFactor = _drTraslado.Item("TipoFactor").ToString
                                                                                End If
                                                                                If _dsPrincipal.Tables("Traslado").Columns.Contains("TasaoCuota") Then
                                                                                    If Not IsDBNull(_drTraslado.Item("TasaOCuota")) Then
                                                                                        item.Tras_TasaoCuota = If(_drTraslado.Item("TasaOCuota").ToString = "", 0, _drTraslado.Item("TasaOCuota").ToString)
                                                                                    End If
                                                                                End If
                                                                                'CFDI33
                                                                                If _dsPrincipal.Tables("Traslado").Columns.Contains("Importe") Then
                                                                                    If Not IsDBNull(_drTraslado.Item("Importe")) Then
                                                                                        item.Tras_Importe = If(_drTraslado.Item("Importe").ToString = "", 0, _drTraslado.Item("Importe").ToString)
                                                                                        If Not IsDBNull(_drTraslado.Item("Impuesto")) Then
                                                                                            ' Both the catalog code and the tax name are
                                                                                            ' matched. "002" or "IVA" sets Tras_Iva, "003" or
                                                                                            ' "IEPS" sets Tras_IEPS, and any other value sets
                                                                                            ' neither.
                                                                                            Select Case _drTraslado.Item("Impuesto")
                                                                                                Case "002", "IVA"
                                                                                                    item.Tras_Iva = IIf(Not IsDBNull(_drTraslado.Item("Importe")), _drTraslado.Item("Importe"), 0)
                                                                                                Case "003", "IEPS"
                                                                                                    item.Tras_IEPS = IIf(Not IsDBNull(_drTraslado.Item("Importe")), _drTraslado.Item("Importe"), 0)
                                                                                            End Select
                                                                                        End If
                                                                                    End If
                                                                                End If

                                                                                ' The same transfer is also stored as a typed entry.
                                                                                ' Base, Importe and TasaOCuota go through
                                                                                ' Convert.ToDecimal on their text, which follows the
                                                                                ' current culture, unlike the invariant Double.Parse
                                                                                ' above. Fields skipped because their column is
                                                                                ' missing or null keep the entry's defaults.
                                                                                Dim _tras As New CLS_ImpuestoProducto_Info
                                                                                With _tras
                                                                                    If Not IsDBNull(_drTraslado.Item("Base")) Then
                                                                                        .Base = If(_drTraslado.Item("Base") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(_drTraslado.Item("Base").ToString))
                                                                                    End If
                                                                                    If _dsPrincipal.Tables("Traslado").Columns.Contains("Importe") Then
                                                                                        If Not IsDBNull(_drTraslado.Item("Importe")) Then
                                                                                            .Importe = If(_drTraslado.Item("Importe") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(_drTraslado.Item("Importe").ToString))
                                                                                        End If
                                                                                    End If
                                                                                    If Not IsDBNull(_drTraslado.Item("Impuesto")) Then
                                                                                        .Impuesto = If(_drTraslado.Item("Impuesto") Is DBNull.Value, String.Empty, _drTraslado.Item("Impuesto").ToString)
                                                                                    End If
                                                                                    If _dsPrincipal.Tables("Traslado").Columns.Contains("TasaOCuota") Then
                                                                                        If Not IsDBNull(_drTraslado.Item("TasaOCuota")) Then
                                                                                            .TasaOCuota = If(_drTraslado.Item("TasaOCuota") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(_drTraslado.Item("TasaOCuota").ToString))
                                                                                        End If
                                                                                    End If
                                                                                    ' Tipo tells transfers from withholdings once both
                                                                                    ' share impuestoList.
                                                                                    .Tipo = "Traslado"
                                                                                    If Not IsDBNull(_drTraslado.Item("TipoFactor")) Then
                                                                                        .TipoFactor = If(_drTraslado.Item("TipoFactor") Is DBNull.Value, String.Empty, _drTraslado.Item("TipoFactor").ToString)
                                                                                    End If
                                                                                End With
                                                                                impuestoList.Add(_tras)
                                                                            Next
                                                                        End If
                                                                    Next
                                                                End If
                                                            End If
                                                        End If
                                                    End If


                                                    If Not _dsPrincipal Is Nothing Then
                                                        Dim drRetenciones() As Data.DataRow
                                                        Dim drRetencion() As Data.DataRow
                                                        If _dsPrincipal.Tables.Contains("Retenciones") Then
                                                            If _dsPrincipal.Tables("Retenciones").Rows.Count > 0 Then
                                                                Dim dtRetenciones = _dsPrincipal.Tables("Retenciones")
                                                                ' Withholdings for the same Impuestos row are
                                                                ' reached the same way, through Impuestos_Id and
                                                                ' Retenciones_Id. They fill the Ret_* fields, which
                                                                ' again end up holding the last withholding's
                                                                ' values. The Retencion table with its Base,
                                                                ' Impuesto and TipoFactor columns must exist once
                                                                ' any matching Retenciones row is found.
                                                                drRetenciones = dtRetenciones.Select(String.Format("Impuestos_Id={0}", dr.Item("Impuestos_Id").ToString))
                                                                If Not drRetenciones Is Nothing AndAlso drRetenciones.Length > 0 Then
                                                                    For Each _dr As Data.DataRow In drRetenciones
                                                                        Dim dtRetencion = _dsPrincipal.Tables("Retencion")
                                                                        drRetencion = dtRetencion.Select(String.Format("Retenciones_Id={0}", _dr.Item("Retenciones_Id").ToString))

                                                                        If Not drRetencion Is Nothing AndAlso drRetencion.Length > 0 Then
                                                                            For Each _drRetencion As Data.DataRow In drRetencion
                                                                                If Not IsDBNull(_drRetencion.Item("Base")) Then
                                                                                    item.Ret_Base = If(_drRetencion.Item("Base").ToString = "", 0, _drRetencion.Item("Base").ToString)
                                                                                End If
                                                                                If Not IsDBNull(_drRetencion.Item("Impuesto")) Then
                                                                                    item.Ret_Impuesto = _drRetencion.Item("Impuesto").ToString
                                                                                End If
                                                                                If Not IsDBNull(_drRetencion.Item("TipoFactor")) Then
                                                                                    item.Ret_TipoFactor = _drRetencion.Item("TipoFactor").ToString
                                                                                End If
                                                                                If _dsPrincipal.Tables("Retencion").Columns.Contains("TasaoCuota") Then
                                                                                    If Not IsDBNull(_drRetencion.Item("TasaoCuota")) Then
                                                                                        item.Ret_TasaoCuota = If(_drRetencion.Item("TasaoCuota").ToString = "", 0, _drRetencion.Item("TasaoCuota").ToString)
                                                                                    End If
                                                                                End If
                                                                                If _dsPrincipal.Tables("Retencion").Columns.Contains("Importe") Then
                                                                                    If Not IsDBNull(_drRetencion.Item("Importe")) Then
                                                                                        item.Ret_Importe = If(_drRetencion.Item("Importe").ToString = "", 0, _drRetencion.Item("Importe").ToString)
                                                                                    End If
                                                                                End If

                                                                                Dim _ret As New CLS_ImpuestoProducto_Info
                                                                                With _ret
                                                                                    If Not IsDBNull(_drRetencion.Item("Base")) Then
                                                                                        .Base = If(_drRetencion.Item("Base") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(_drRetencion.Item("Base").ToString))
                                                                                    End If
                                                                                    If _dsPrincipal.Tables("Retencion").Columns.Contains("Importe") Then
                                                                                        If Not IsDBNull(_drRetencion.Item("Importe")) Then
                                                                                            .Importe = If(_drRetencion.Item("Importe") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(_drRetencion.Item("Importe").ToString))
                                                                                        End If
                                                                                    End If
                                                                                    If Not IsDBNull(_drRetencion.Item("Impuesto")) Then
                                                                                        .Impuesto = If(_drRetencion.Item("Impuesto") Is DBNull.Value, String.Empty, _drRetencion.Item("Impuesto").ToString)
                                                                                    End If
                                                                                    If _dsPrincipal.Tables("Retencion").Columns.Contains("TasaOCuota") Then
                                                                                        If Not IsDBNull(_drRetencion.Item("TasaOCuota")) Then
                                                                                            .TasaOCuota = If(_drRetencion.Item("TasaOCuota") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(_drRetencion.Item("TasaOCuota").ToString))
                                                                                        End If
                                                                                    End If
                                                                                    .Tipo = "Retencion"
                                                                                    If Not IsDBNull(_drRetencion.Item("TipoFactor")) Then
                                                                                        .TipoFactor = If(_drRetencion.Item("TipoFactor") Is DBNull.Value, String.Empty, _drRetencion.Item("TipoFactor").ToString)
                                                                                    End If
                                                                                End With
                                                                                impuestoList.Add(_ret)
                                                                            Next
                                                                        End If
                                                                    Next
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next

                                                ' Impuesto is assigned only when this concept has at
                                                ' least one Impuestos row. A concept with such a row
                                                ' but no transfers or withholdings gets an empty
                                                ' list.
                                                item.Impuesto = impuestoList
                                            End If
                                        End If
                                    End If
                                End If
                            End If


                            itemDetRows.Add(item)
                        Next

                        ' The new list replaces any Detalle the caller's object already had rather
                        ' than adding to it.
                        .Detalle = itemDetRows

                    End If

                End With
                Return gComprobanteInfo
            Catch ex As Exception
                ' Any failure, from reading the file to a missing table or column, reaches the
                ' caller as the same exception object.
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' The XML is saved to a file in the current directory, named from a new Guid, because the
        ''' overload used below reads from a path. The file is deleted whether that overload returns
        ''' or throws.
        ''' </summary>
        Public Shared Function CreategComprobanteObject(ByVal Id As Integer, ByVal xml As String) As CLS_gComprobanteInfo
            Dim xmldoc As New XmlDocument()
            ' LoadXml rejects malformed text before anything is written, so in that case no
            ' temporary file is created.
            xmldoc.LoadXml(xml)
            Dim strpathfile As String = Path.Combine(System.IO.Directory.GetCurrentDirectory, $"{Guid.NewGuid()}.xml")
            xmldoc.Save(strpathfile)
            Try
                Return CreategComprobanteObject(strpathfile, Id)
            Finally
                If File.Exists(strpathfile) Then
                    File.Delete(strpathfile)
                End If
            End Try
        End Function
        ''' <summary>
        ''' Builds the object from a stored master record instead of XML. Descuento and Iva are set
        ''' to 0, and IdgMaestra takes Id. One placeholder line with quantity 1, and Importe and
        ''' valorUnitario both equal to Subtotal, stands in for the real concepts. gMaestraInfo must
        ''' not be Nothing.
        ''' </summary>
        Public Shared Function CreategComprobanteObject(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal gMaestraInfo As CLS_gMaestraInfo, ByVal Id As Integer) As CLS_gComprobanteInfo
            Try

                If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo

                Dim gComprobanteDetalleInfoColl As New List(Of CLS_gComprobanteDetalleInfo)

                With gComprobanteInfo
                    .Descuento = 0
                    .EmisorRazonSocial = gMaestraInfo.RazonSocialEmisor
                    .EmisorRFC = gMaestraInfo.RFCEmisor
                    .InvoiceDate = gMaestraInfo.FechaFacturacion
                    .FechaTimbrado = gMaestraInfo.FechaTimbrado
                    .IdgMaestra = Id
                    .Iva = 0
                    .ReceptorRazonSocial = gMaestraInfo.RazonSocialReceptor
                    .ReceptorRFC = gMaestraInfo.RFCReceptor
                    .Subtotal = gMaestraInfo.Subtotal
                    .Total = gMaestraInfo.Total
                    .UUID = gMaestraInfo.uuid

                    Dim gComprobanteDetalleInfo As New CLS_gComprobanteDetalleInfo
                    gComprobanteDetalleInfo.NoIdentificacion = "XXXX"
                    gComprobanteDetalleInfo.Cantidad = 1
                    gComprobanteDetalleInfo.Descripcion = "Producto Creado automaticamente."
                    gComprobanteDetalleInfo.Importe = gMaestraInfo.Subtotal
                    gComprobanteDetalleInfo.Unidad = "N/A"
                    gComprobanteDetalleInfo.valorUnitario = gMaestraInfo.Subtotal

                    ' The placeholder is appended to any existing Detalle, so calling this twice
                    ' on the same object yields two placeholder lines.
                    If gComprobanteInfo.Detalle Is Nothing Then gComprobanteInfo.Detalle = New List(Of CLS_gComprobanteDetalleInfo)
                    gComprobanteInfo.Detalle.Add(gComprobanteDetalleInfo)
                End With
                Return gComprobanteInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Elimina los pagos del XML si estan pero no deja campos en 0.
        ''' </summary>
        ''' <param name="ComprobanteInfo"></param>
        ''' <returns>Regresa true si hay pagos en el xml de origen, false si no hay pagos en el xml inicial.</returns>
        Public Function ConservarPagos(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            ' Only direct children of the root are scanned. Names are matched case-insensitively
            ' as substrings through InStr, so a pago10:Pagos element also counts as pago10:Pago.
            Dim resulttb As Boolean = False
            Try
                ' A Nothing object or an empty CFDXML goes to the Else branch and throws, which
                ' the Catch then wraps.
                If (Not ComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML)) Then
                    Dim Doc = New System.Xml.XmlDocument
                    Doc.LoadXml(ComprobanteInfo.CFDXML)
                    Dim _child As Xml.XmlNode = Doc.DocumentElement
                    If Not _child Is Nothing Then

                        For Each _node As XmlNode In _child.ChildNodes
                            If InStr(_node.Name.ToString.ToUpper, "cfdi:Complemento".ToUpper) > 0 AndAlso _node.HasChildNodes Then
                                ' The children are copied to a list first because RemoveChild
                                ' would otherwise change the collection being enumerated.
                                For Each item As XmlNode In _node.ChildNodes.Cast(Of XmlNode)().ToList()
                                    ' A payment node ends the method here with True. Complement
                                    ' children that came before it were removed only from Doc,
                                    ' which is not written back on this path, so CFDXML keeps its
                                    ' original text.
                                    If InStr(item.Name.ToString.ToUpper, "pago10:Pago".ToUpper) > 0 Or InStr(item.Name.ToString.ToUpper, "pagos10:Pago".ToUpper) > 0 Then
                                        resulttb = True
                                        Return resulttb
                                    Else
                                        _node.RemoveChild(item)
                                    End If
                                Next
                            End If
                            ' ComplementoConcepto nodes are removed from each Concepto. Like the
                            ' complement removals, these reach CFDXML only if no payment node
                            ' turns up anywhere in the scan.
                            If InStr(_node.Name.ToString.ToUpper, "cfdi:Conceptos".ToUpper) > 0 AndAlso _node.HasChildNodes Then
                                For Each item As XmlNode In _node.ChildNodes
                                    If InStr(item.Name.ToString.ToUpper, "cfdi:Concepto".ToUpper) > 0 Then
                                        For Each _subnod As XmlNode In item.ChildNodes
                                            If InStr(_subnod.Name.ToString.ToUpper, "cfdi:ComplementoConcepto".ToUpper) > 0 Then
                                                item.RemoveChild(_subnod)
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    Else
                        Throw New Exception("El XML no es válido.")
                    End If
                    'Reemplaza el CFDI original por el modificado
                    Dim sw = New StringWriter
                    ' The edited document is serialized through an XmlTextWriter into a
                    ' StringWriter, and the resulting string replaces CFDXML on the caller's
                    ' object.
                    Dim xwr = New XmlTextWriter(sw)
                    Doc.WriteTo(xwr)
                    ComprobanteInfo.CFDXML = sw.ToString()
                Else
                    Throw New Exception("No recibí todos los parámetros para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Every failure, including the two argument checks above, is written to the
                ' console. It is then rethrown as a plain Exception whose message is the fixed
                ' prefix followed by the original message.
                Dim mensajeError As String = $"CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {ex.Message}"
                Console.WriteLine(mensajeError)
                Throw New Exception(mensajeError)
            End Try
            ' Reached only when no payment node was found, so the result here is False.
            Return resulttb
        End Function

    End Class

End Namespace
