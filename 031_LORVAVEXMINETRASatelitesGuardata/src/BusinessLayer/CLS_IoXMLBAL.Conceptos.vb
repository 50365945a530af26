' Reads invoice XML into the program's comprobante and detail objects, using DataSet tables that
' hold one table per XML element name. GetConceptos3_3 takes an already loaded DataSet and walks
' Concepto, then Impuestos, then Traslados/Retenciones, then Traslado/Retencion, following the key
' columns that link nested tables. It copies each concept's taxes into flat fields on the detail
' object and also gathers them into a per-concept tax list. CreategComprobanteObject reads a file
' itself. It loads the file text, after two character replacements and two node-removal calls on
' CLS_IoXMLBAL, into a DataSet for the TimbreFiscalDigital and Concepto rows. It loads the same
' file a second time through the cfdv3_2 Comprobante type for the header, issuer, receiver and
' totals. The two methods share no state; the first builds new objects and the second fills the
' caller's object or a new one.
Imports System.Data
Imports System.IO
Imports System.Globalization
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects


Namespace BusinessLayer
    Partial Public Class CLS_IoXMLBAL

#Region "Public Functions"

        ''' <summary>
        ''' Builds one detail object per row of the Concepto table, in row order. Each value is read
        ''' only when its column exists, so an absent attribute leaves that property at its default.
        ''' Taxes are found by filtering child tables on the parent key columns Concepto_Id,
        ''' Impuestos_Id, Traslados_Id and Retenciones_Id. Returns Nothing when there is no Concepto
        ''' table and an empty list when that table has no rows.
        ''' </summary>
        Public Shared Function GetConceptos3_3(ByVal ds As DataSet) As List(Of CLS_gComprobanteDetalleInfo)
            Try
                Dim ListaConceptos As List(Of CLS_gComprobanteDetalleInfo) = New List(Of CLS_gComprobanteDetalleInfo)()
                Dim Nombre As String = String.Empty
                Dim Cuenta As String = String.Empty
                Dim Formato As String = String.Empty

                If (ds.Tables.Contains("Concepto")) Then
                    For Each dr As Data.DataRow In ds.Tables("Concepto").Rows
                        Dim objRow As New CLS_gComprobanteDetalleInfo

                        ' Contains returns a Boolean, and its ToString text ("True" or "False") is
                        ' converted back to Boolean by the If, so each of these tests is simply
                        ' whether the column exists.
                        If (ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString) Then objRow.NoIdentificacion = dr("noIdentificacion").ToString
                        ' Numbers are parsed with the invariant culture, so "." is always the
                        ' decimal separator: "2.5" gives 2.5 on any machine. An empty or
                        ' non-numeric cell throws, and the catch below reports it.
                        If (ds.Tables("Concepto").Columns.Contains("cantidad").ToString) Then objRow.Cantidad = Double.Parse(dr("cantidad").ToString, CultureInfo.InvariantCulture)
                        If (ds.Tables("Concepto").Columns.Contains("descripcion").ToString) Then objRow.Descripcion = dr("descripcion").ToString
                        If (ds.Tables("Concepto").Columns.Contains("importe").ToString) Then objRow.Importe = Double.Parse(dr("importe").ToString, CultureInfo.InvariantCulture)
                        If (ds.Tables("Concepto").Columns.Contains("unidad").ToString) Then objRow.Unidad = dr("unidad").ToString
                        If (ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString) Then objRow.valorUnitario = Double.Parse(dr("valorUnitario").ToString, CultureInfo.InvariantCulture)
                        If (ds.Tables("Concepto").Columns.Contains("ClaveProdServ").ToString) Then objRow.ClaveProdServ = dr("ClaveProdServ").ToString
                        If (ds.Tables("Concepto").Columns.Contains("ClaveUnidad").ToString) Then objRow.ClaveUnidad = dr("ClaveUnidad").ToString

                        If (ds.Tables("Concepto").Columns.Contains("Descuento").ToString) Then
                            ' An empty Descuento cell becomes 0; otherwise the text itself, such
                            ' as "10.00", is assigned and converted to the property's type.
                            objRow.DescuentoC = IIf(dr("Descuento").ToString = "", 0, dr("Descuento").ToString)
                        End If


                        ' Taxes are looked up only when an Impuestos table with rows exists;
                        ' otherwise the concept keeps its default tax fields and Impuesto list.
                        If (ds.Tables.Contains("Impuestos") AndAlso ds.Tables("Impuestos").Rows.Count > 0) Then
                            Dim Rows As Data.DataRow() = Nothing
                            ' Both tables need the Concepto_Id key; if either lacks it, Rows stays
                            ' Nothing and no taxes are attached to this concept.
                            If (ds.Tables("Concepto").Columns.Contains("Concepto_Id") AndAlso ds.Tables("Impuestos").Columns.Contains("Concepto_Id")) Then
                                ' The filter picks the Impuestos rows nested under this concept,
                                ' e.g. Concepto_Id = '3' for a concept whose key value is 3.
                                Rows = ds.Tables("Impuestos").Select(String.Format("Concepto_Id = '{0}'", dr("Concepto_Id")))
                            End If

                            If (Rows IsNot Nothing AndAlso Rows.Count > 0) Then
                                ' Transfers are collected first, then withholdings; both kinds
                                ' share this one list and are told apart only by Tipo.
                                Dim ListImpProd As List(Of CLS_ImpuestoProducto_Info) = New List(Of CLS_ImpuestoProducto_Info)()
                                If (ds.Tables.Contains("Traslados") AndAlso ds.Tables("Traslados").Rows.Count > 0) Then
                                    For Each drImp As Data.DataRow In Rows
                                        Dim RowsTraslados As Data.DataRow() = Nothing
                                        ' Each level narrows by the parent's key: the matching
                                        ' Impuestos rows give Traslados rows, and those give
                                        ' Traslado rows.
                                        RowsTraslados = ds.Tables("Traslados").Select(String.Format("Impuestos_Id = '{0}'", drImp("Impuestos_Id")))
                                        If (RowsTraslados IsNot Nothing AndAlso RowsTraslados.Count > 0) Then
                                            If (ds.Tables.Contains("Traslado") AndAlso ds.Tables("Traslado").Rows.Count > 0) Then

                                                For Each drTras As Data.DataRow In RowsTraslados
                                                    Dim RowsTraslado As Data.DataRow() = Nothing
                                                    RowsTraslado = ds.Tables("Traslado").Select(String.Format("Traslados_Id = '{0}'", drTras("Traslados_Id")))
                                                    If (RowsTraslado IsNot Nothing AndAlso RowsTraslado.Count > 0) Then
                                                        For Each drTraslado As Data.DataRow In RowsTraslado
                                                            ' The flat Tras_* fields are overwritten for each
                                                            ' Traslado, so with several transfers they hold the
                                                            ' last one's values; the full set is kept in
                                                            ' ListImpProd. Empty cells become 0 for the numeric
                                                            ' fields.
                                                            If (ds.Tables("Traslado").Columns.Contains("Base")) Then objRow.Tras_Base = IIf(drTraslado("Base").ToString = "", 0, drTraslado("Base").ToString)
                                                            If (ds.Tables("Traslado").Columns.Contains("Impuesto").ToString) Then objRow.Tras_Impuesto = drTraslado("Impuesto").ToString()
                                                            If (ds.Tables("Traslado").Columns.Contains("TipoFactor").ToString) Then objRow.Tras_TipoFactor = drTraslado("TipoFactor").ToString()
                                                            If (ds.Tables("Traslado").Columns.Contains("TasaOCuota").ToString) Then objRow.Tras_TasaoCuota = IIf(drTraslado("TasaOCuota").ToString = "", 0, drTraslado("TasaOCuota").ToString)
                                                            If (ds.Tables("Traslado").Columns.Contains("Importe").ToString) Then
                                                                objRow.Tras_Importe = IIf(drTraslado("Importe").ToString = "", 0, drTraslado("Importe").ToString)

                                                                ' Tras_Iva and Tras_IEPS are chosen by tax code,
                                                                ' accepting either the code or the name: a transfer
                                                                ' with Impuesto "002" and Importe 16.00 sets
                                                                ' Tras_Iva to 16.00, and any other code sets
                                                                ' neither. A later transfer of the same tax replaces
                                                                ' the earlier value rather than adding to it.
                                                                If (drTraslado("Impuesto") IsNot DBNull.Value) Then
                                                                    Select Case drTraslado("Impuesto")
                                                                        Case "002", "IVA"
                                                                            objRow.Tras_Iva = If(drTraslado("Importe") IsNot DBNull.Value, drTraslado("Importe"), 0)
                                                                        Case "003", "IEPS"
                                                                            objRow.Tras_IEPS = If(drTraslado("Importe") IsNot DBNull.Value, drTraslado("Importe"), 0)
                                                                    End Select
                                                                End If
                                                            End If

                                                            ' One tax entry is built for every Traslado row.
                                                            ' Base, Impuesto and TipoFactor are read without a
                                                            ' column check, so the Traslado table must have
                                                            ' those columns. A DBNull cell leaves the matching
                                                            ' property at its default.
                                                            Dim objImpuesto As CLS_ImpuestoProducto_Info = New CLS_ImpuestoProducto_Info()

                                                            With objImpuesto
                                                                If Not (IsDBNull(drTraslado("Base"))) Then .Base = If(drTraslado("Base") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(drTraslado("Base").ToString()))
                                                                If (ds.Tables("Traslado").Columns.Contains("Importe")) Then
                                                                    If Not (IsDBNull(drTraslado("Importe"))) Then .Importe = If(drTraslado("Importe") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(drTraslado("Importe").ToString()))
                                                                End If

                                                                If Not (IsDBNull(drTraslado("Impuesto"))) Then .Impuesto = If(drTraslado("Impuesto") Is DBNull.Value, String.Empty, drTraslado("Impuesto").ToString())

                                                                If (ds.Tables("Traslado").Columns.Contains("TasaOCuota")) Then
                                                                    If Not (IsDBNull(drTraslado("TasaOCuota"))) Then .TasaOCuota = If(drTraslado("TasaOCuota") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(drTraslado("TasaOCuota").ToString()))
                                                                End If

                                                                ' Tipo is the only field that distinguishes a
                                                                ' transfer entry from a withholding entry in the
                                                                ' shared list.
                                                                .Tipo = "Traslado"

                                                                If Not (IsDBNull(drTraslado("TipoFactor"))) Then .TipoFactor = If(drTraslado("TipoFactor") Is DBNull.Value, String.Empty, drTraslado("TipoFactor").ToString())

                                                            End With


                                                            ListImpProd.Add(objImpuesto)
                                                        Next
                                                    End If
                                                Next

                                            End If
                                        End If
                                    Next
                                End If

                                ' Withholdings follow the same three-level path through
                                ' Retenciones and Retencion. They are appended after all of this
                                ' concept's transfers.
                                If (ds.Tables.Contains("Retenciones") AndAlso ds.Tables("Retenciones").Rows.Count > 0) Then
                                    For Each drImp As Data.DataRow In Rows
                                        Dim RowsRetenciones As Data.DataRow() = Nothing
                                        RowsRetenciones = ds.Tables("Retenciones").Select(String.Format("Impuestos_Id = '{0}'", drImp("Impuestos_Id")))
                                        If (RowsRetenciones IsNot Nothing AndAlso RowsRetenciones.Count > 0) Then
                                            If (ds.Tables.Contains("Retencion") AndAlso ds.Tables("Retencion").Rows.Count > 0) Then
                                                For Each drTras As Data.DataRow In RowsRetenciones
                                                    Dim RowsRetencion As Data.DataRow() = Nothing
                                                    RowsRetencion = ds.Tables("Retencion").Select(String.Format("Retenciones_Id = '{0}'", drTras("Retenciones_Id")))
                                                    If (RowsRetencion IsNot Nothing AndAlso RowsRetencion.Count > 0) Then
                                                        For Each drRetencion As Data.DataRow In RowsRetencion
                                                            ' Ret_* fields are flat like Tras_*, so several
                                                            ' withholdings leave only the last one's values. No
                                                            ' per-tax field, like Tras_Iva for transfers, is
                                                            ' filled for withholdings.
                                                            If (ds.Tables("Retencion").Columns.Contains("Base").ToString) Then objRow.Ret_Base = IIf(drRetencion("Base").ToString = "", 0, drRetencion("Base").ToString)
                                                            If (ds.Tables("Retencion").Columns.Contains("Impuesto").ToString) Then objRow.Ret_Impuesto = drRetencion("Impuesto").ToString()
                                                            If (ds.Tables("Retencion").Columns.Contains("TipoFactor").ToString) Then objRow.Ret_TipoFactor = drRetencion("TipoFactor").ToString()
                                                            If (ds.Tables("Retencion").Columns.Contains("TasaoCuota").ToString) Then objRow.Ret_TasaoCuota = IIf(drRetencion("TasaoCuota").ToString = "", 0, drRetencion("TasaoCuota").ToString)
                                                            If (ds.Tables("Retencion").Columns.Contains("Importe").ToString) Then objRow.Ret_Importe = IIf(drRetencion("Importe").ToString = "", 0, drRetencion("Importe").ToString)

                                                            ' Base, Impuesto and TipoFactor are again read
                                                            ' without a column check, so the Retencion table
                                                            ' must carry them.
                                                            Dim objImpuesto As CLS_ImpuestoProducto_Info = New CLS_ImpuestoProducto_Info()

                                                            With objImpuesto
                                                                If Not (IsDBNull(drRetencion("Base"))) Then .Base = If(drRetencion("Base") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(drRetencion("Base").ToString()))

                                                                If (ds.Tables("Retencion").Columns.Contains("Importe")) Then
                                                                    If Not (IsDBNull(drRetencion("Importe"))) Then .Importe = If(drRetencion("Importe") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(drRetencion("Importe").ToString()))
                                                                End If

                                                                If Not (IsDBNull(drRetencion("Impuesto"))) Then .Impuesto = If(drRetencion("Impuesto") Is DBNull.Value, String.Empty, drRetencion("Impuesto").ToString())
                                                                If (ds.Tables("Retencion").Columns.Contains("TasaOCuota")) Then
                                                                    If Not (IsDBNull(drRetencion("TasaOCuota"))) Then .TasaOCuota = If(drRetencion("TasaOCuota") Is DBNull.Value, Convert.ToDecimal(0), Convert.ToDecimal(drRetencion("TasaOCuota").ToString()))
                                                                End If

                                                                .Tipo = "Retencion"

                                                                If Not (IsDBNull(drRetencion("TipoFactor"))) Then .TipoFactor = If(drRetencion("TipoFactor") Is DBNull.Value, String.Empty, drRetencion("TipoFactor").ToString())
                                                            End With

                                                            ListImpProd.Add(objImpuesto)
                                                        Next
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If

                                ' The list is attached only when this concept matched Impuestos
                                ' rows. It can still be empty if no Traslado or Retencion rows
                                ' matched.
                                objRow.Impuesto = ListImpProd

                            End If
                        End If

                        ' Every concept row is added, including one that has no taxes.
                        ListaConceptos.Add(objRow)
                    Next
                    Return ListaConceptos
                End If

                ' Reached only when there is no Concepto table at all, so callers get Nothing here
                ' rather than an empty list and must test for it.
                Return Nothing
            Catch ex As Exception
                ' Any failure, such as a bad number format, is rethrown as a plain Exception whose
                ' message is "GetConceptos3_3:" followed by the original message. Only that
                ' message is carried over.
                Throw New Exception(String.Format("GetConceptos3_3:{0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Fills a header object from an invoice file and returns it, creating a new one when
        ''' gComprobanteInfo is Nothing. Fields whose source is absent, such as the address blocks,
        ''' are not assigned, so a reused object keeps its earlier values there. Id is stored as
        ''' IdgMaestra.
        ''' </summary>
        Public Shared Function CreategComprobanteObject(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As CLS_gComprobanteInfo
            Try
                Dim Comprobante As New CLS_ComprobanteInfo
                Dim Xml As New CLS_IoXMLBAL

                ' The sequences Ã¼ and Ãœ in the file text are replaced by ü and Ü before parsing,
                ' so CFDXML and the DataSet see the replaced letters.
                Comprobante.CFDXML = Xml.ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
                ' Both removal calls take Comprobante, and the StringReader below reads CFDXML as
                ' it stands after them, so they must run before the reader is created.
                Xml.RemoveAddendaNode(Comprobante)
                Xml.RemoveComplementosNode(Comprobante)

                Dim sr As New StringReader(Comprobante.CFDXML)

                If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo

                Dim ds As New DataSet
                ' ReadXml builds tables from the element names in the text. TimbreFiscalDigital
                ' and Concepto are read from it below, so the text must still contain those
                ' elements after the removals above.
                ds.ReadXml(sr)

                ''Se crea el objeto de comprobante del nuevo framework
                Dim objComprobante As Facturak.EntityObjects.cfdv3_2.Comprobante

                ' The typed Comprobante is loaded from the file on disk, not from the replaced and
                ' trimmed text. Header fields therefore come from the file as stored.
                objComprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FullFileName)
                Dim ListaConceptos As List(Of CLS_gComprobanteDetalleInfo) = New List(Of CLS_gComprobanteDetalleInfo)()
                ' serie is set to an empty string when missing, so Serie below is never Nothing.
                If (objComprobante.serie Is Nothing) Then objComprobante.serie = String.Empty

                If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo

                With gComprobanteInfo
                    .CondicionesDePago = objComprobante.condicionesDePago
                    .Descuento = Convert.ToDouble(objComprobante.descuento)
                    ' Issuer address fields are copied only when DomicilioFiscal exists. Emisor
                    ' itself is used without a check.
                    If objComprobante.Emisor.DomicilioFiscal IsNot Nothing Then
                        .EmisorCalle = objComprobante.Emisor.DomicilioFiscal.calle
                        .EmisorCodigoPostal = objComprobante.Emisor.DomicilioFiscal.codigoPostal
                        .EmisorColonia = objComprobante.Emisor.DomicilioFiscal.colonia
                        .EmisorEstado = objComprobante.Emisor.DomicilioFiscal.estado
                        .EmisorMunicipio = objComprobante.Emisor.DomicilioFiscal.municipio
                        .EmisorNoExterior = objComprobante.Emisor.DomicilioFiscal.noExterior
                        .EmisorPais = objComprobante.Emisor.DomicilioFiscal.pais
                    End If
                    .EmisorRazonSocial = objComprobante.Emisor.nombre
                    .EmisorRFC = objComprobante.Emisor.rfc
                    .InvoiceDate = objComprobante.fecha
                    ' Stamp data comes from the first TimbreFiscalDigital row; a missing table or
                    ' row throws. CDate parses the text with the current culture.
                    .FechaTimbrado = CDate(ds.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado").ToString)
                    .Folio = objComprobante.folio
                    .FormaDePago = objComprobante.formaDePago
                    .IdgMaestra = Id
                    ' Only the IVA transfers at invoice level are added to Iva. For example, IEPS 80
                    ' followed by IVA 160 gives Iva = 160.
                    If objComprobante.Impuestos.Traslados.Count > 0 Then
                        ' Iva is reset only when transfers exist; with none, it keeps whatever
                        ' value the object already had.
                        .Iva = 0
                        For Each Traslado As Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTraslado In objComprobante.Impuestos.Traslados
                            If Traslado.impuesto = Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then .Iva += Convert.ToDouble(Traslado.importe)
                        Next
                    End If
                    ' NoCertificadoSAT, SelloCFD, SelloSAT and UUID are all taken from the same
                    ' first stamp row as FechaTimbrado.
                    .NoCertificadoSAT = ds.Tables("TimbreFiscalDigital").Rows(0)("noCertificadoSAT").ToString
                    If objComprobante.Receptor.Domicilio IsNot Nothing Then
                        .ReceptorCalle = objComprobante.Receptor.Domicilio.calle
                        .ReceptorCodigoPostal = objComprobante.Receptor.Domicilio.codigoPostal
                        .ReceptorColonia = objComprobante.Receptor.Domicilio.colonia
                        .ReceptorEstado = objComprobante.Receptor.Domicilio.estado
                        .ReceptorMunicipio = objComprobante.Receptor.Domicilio.municipio
                        .ReceptorNoExterior = objComprobante.Receptor.Domicilio.noExterior
                        .ReceptorPais = objComprobante.Receptor.Domicilio.pais
                    End If
                    .ReceptorRazonSocial = objComprobante.Receptor.nombre
                    .ReceptorRFC = objComprobante.Receptor.rfc

                    .SelloCFD = ds.Tables("TimbreFiscalDigital").Rows(0)("SelloCFD").ToString
                    .SelloSAT = ds.Tables("TimbreFiscalDigital").Rows(0)("SelloSAT").ToString()
                    .Serie = objComprobante.serie
                    .Subtotal = Convert.ToDouble(objComprobante.subTotal)
                    .Total = Convert.ToDouble(objComprobante.total)
                    .UUID = ds.Tables("TimbreFiscalDigital").Rows(0)("UUID").ToString()
                    ' Concept rows are read here without the table check that GetConceptos3_3
                    ' does, so text without Concepto elements throws. Only six basic attributes
                    ' are read; there is no discount, product or unit key, and no tax list.
                    For Each dr As Data.DataRow In ds.Tables("Concepto").Rows
                        Dim objRow As New CLS_gComprobanteDetalleInfo
                        If (ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString) Then objRow.NoIdentificacion = dr("noIdentificacion").ToString
                        ' As in GetConceptos3_3, parsing uses the invariant culture, so "1.50"
                        ' gives 1.5 and an empty cell throws.
                        If (ds.Tables("Concepto").Columns.Contains("cantidad").ToString) Then objRow.Cantidad = Double.Parse(dr("cantidad").ToString, CultureInfo.InvariantCulture)
                        If (ds.Tables("Concepto").Columns.Contains("descripcion").ToString) Then objRow.Descripcion = dr("descripcion").ToString
                        If (ds.Tables("Concepto").Columns.Contains("importe").ToString) Then objRow.Importe = Double.Parse(dr("importe").ToString, CultureInfo.InvariantCulture)
                        If (ds.Tables("Concepto").Columns.Contains("unidad").ToString) Then objRow.Unidad = dr("unidad").ToString
                        If (ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString) Then objRow.valorUnitario = Double.Parse(dr("valorUnitario").ToString, CultureInfo.InvariantCulture)

                        ' Transfer and withholding fields are set to zero or empty explicitly, so
                        ' detail lines from this path carry no tax breakdown.
                        objRow.Tras_Base = 0
                        objRow.Tras_Impuesto = ""
                        objRow.Tras_TipoFactor = ""
                        objRow.Tras_TasaoCuota = 0
                        objRow.Tras_Importe = 0

                        objRow.Ret_Base = 0
                        objRow.Ret_Impuesto = ""
                        objRow.Ret_TipoFactor = ""
                        objRow.Ret_TasaoCuota = 0
                        objRow.Ret_Importe = 0

                        ListaConceptos.Add(objRow)
                    Next

                    ' Detalle is replaced with the new list, dropping any list the passed object
                    ' already held.
                    .Detalle = ListaConceptos
                End With


                Return gComprobanteInfo
            Catch ex As Exception
                ' The caught exception is rethrown as is, not wrapped with the method name as in
                ' GetConceptos3_3.
                Throw ex
            End Try

        End Function

#End Region

    End Class
End Namespace
