' Reads payment complement data out of a CFDI XML string, and exports, deletes and looks up
' payment records for the partial class. GetListPagosFromXML strips the addenda and passes the
' comprobante through ConservarPagos. It then loads the XML into a DataSet whose inferred tables
' are linked by generated *_Id columns, and rebuilds one CLS_Pago per Pago row with its documents,
' taxes, retentions and transfers. ExportToXML2 and SuprimirPago both look up a comprobante by
' number and date and use its UUID as a gate: export needs one, and deletion refuses when one
' exists. The other methods hand their arguments to the _RecepcionPagosDAO field, which
' SuprimirPago replaces with a new instance on each call.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos
Imports CFDLib
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports MinetraData

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL


    ''' <summary>
    ''' Returns the payments in the order of the Pago table's rows. When the XML has no Pago table,
    ''' or that table has no rows, the result is an empty list rather than Nothing. Child rows are
    ''' attached by comparing generated Pago_Id values as strings, so a Pago only gets the documents
    ''' and taxes nested under that same element.
    ''' </summary>
    Public Function GetListPagosFromXML(CFDIXML As String) As List(Of CLS_Pago)
        Dim ComplementoInfo As New Facturak.Entity.CLS_ComplementosPagosInfo()
        Dim PagoInfo As New Facturak.Entity.CLS_Pago()
        Dim ComplementoPagosBal As New CLS_ComplementosPagosBAL()
        Dim PagoId As Integer = 0
        Dim keyComplemento As Integer = 0
        Dim comprobante As New Facturak.CLS_ComprobanteInfo()
        Dim Pagos As New List(Of CLS_Pago)
        Dim Pago As New CLS_Pago
        Dim DoctoRelacionado As New CLS_DoctoRelacionado
        Dim ListaDoctos As New List(Of CLS_DoctoRelacionado)
        Dim ListaImpuestosPago As New List(Of CLS_Impuestos)
        Dim ListaRetenciones As New List(Of CLS_Retencion)
        Dim ListaTraslados As New List(Of CLS_Traslado)

        ' The XML goes on a comprobante object because the addenda removal and ConservarPagos both
        ' work on that object, and the DataSet is built afterwards from its CFDXML rather than
        ' from the argument.
        comprobante.CFDXML = CFDIXML
        Dim CfdioXML As New CLS_IoXMLBAL
        ' The addenda has to be removed before ReadXml below, which keeps its elements out of the
        ' inferred tables.
        Call (New Facturak.BusinessLayer.CLS_AddendaBAL).RemoveAddendaNode(comprobante)
        CfdioXML.ConservarPagos(comprobante)
        '-- Creando dataset de la cadena xml
        Dim stx As IO.StringReader = New IO.StringReader(comprobante.CFDXML)
        Dim x As DataSet = New DataSet()
        ' ReadXml infers the schema: nested elements become tables linked by generated columns
        ' such as Pago_Id, Impuestos_Id, Retenciones_Id and Traslados_Id, and the loops below join
        ' on these columns. Malformed XML throws here.
        x.ReadXml(stx)
        ''--Vaciando tabla "Pago" en obj Pago
        If x IsNot Nothing AndAlso x.Tables.Contains("Pago") AndAlso x.Tables("Pago").Rows.Count > 0 Then
            For Each Row As DataRow In x.Tables("Pago").Rows
                Pago = New CLS_Pago
                ' Each field is copied only when its attribute exists as a column of the table. A
                ' row that lacks the attribute yields DBNull, whose ToString is an empty string.
                If x.Tables("Pago").Columns.Contains("FechaPago").ToString = True Then Pago.FechaPago = Row("FechaPago").ToString()
                If x.Tables("Pago").Columns.Contains("FormaDePagoP").ToString = True Then Pago.FormaDePagoP = Row("FormaDePagoP").ToString()
                If x.Tables("Pago").Columns.Contains("MonedaP").ToString = True Then Pago.MonedaP = Row("MonedaP").ToString()
                ' Reads FormaDePagoP again, replacing the value set two lines above, and stores 0
                ' when it is empty. IIf evaluates both branches before choosing, so both ToString
                ' calls always run.
                If x.Tables("Pago").Columns.Contains("FormaDePagoP").ToString = True Then Pago.FormaDePagoP = IIf(Row("FormaDePagoP").ToString() = "", 0, Row("FormaDePagoP").ToString())
                ' An empty amount becomes 0; any other text is converted to the property type on
                ' assignment. For example, Monto "1500.50" is stored from that string, while a
                ' missing Monto gives 0.
                If x.Tables("Pago").Columns.Contains("Monto").ToString = True Then Pago.Monto = IIf(Row("Monto").ToString() = "", 0, Row("Monto").ToString())
                If x.Tables("Pago").Columns.Contains("NumOperacion").ToString = True Then Pago.NumOperacion = Row("NumOperacion").ToString()
                If x.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString = True Then Pago.RfcEmisorCtaOrd = Row("RfcEmisorCtaOrd").ToString()
                If x.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString = True Then Pago.NomBancoOrdExt = Row("NomBancoOrdExt").ToString()
                If x.Tables("Pago").Columns.Contains("CtaOrdenante").ToString = True Then Pago.CtaOrdenante = Row("CtaOrdenante").ToString()
                If x.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString = True Then Pago.RfcEmisorCtaBen = Row("RfcEmisorCtaBen").ToString()
                If x.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString = True Then Pago.CtaBeneficiario = Row("CtaBeneficiario").ToString()
                If x.Tables("Pago").Columns.Contains("TipoCadPago").ToString = True Then Pago.TipoCadPago = Row("TipoCadPago").ToString()
                If x.Tables("Pago").Columns.Contains("CertPago").ToString = True Then Pago.CertPago = Row("CertPago").ToString()
                If x.Tables("Pago").Columns.Contains("CadPago").ToString = True Then Pago.CadPago = Row("CadPago").ToString()
                If x.Tables("Pago").Columns.Contains("SelloPago").ToString = True Then Pago.SelloPago = Row("SelloPago").ToString()

                ''Agregado para traer RFC del emisor
                Pago.RFC = x.Tables("Emisor").Rows(0)("Rfc")

                '-- DoctoRelacionado
                '--Vaciando tabla "DoctoRelacionado" en la lista de documentos del pago
                If x IsNot Nothing AndAlso x.Tables.Contains("DoctoRelacionado") AndAlso x.Tables("DoctoRelacionado").Rows.Count > 0 Then
                    ' A new list for each Pago keeps one payment's documents out of another's
                    ' Documentos.
                    ListaDoctos = New List(Of CLS_DoctoRelacionado)
                    For Each Row2 As DataRow In x.Tables("DoctoRelacionado").Rows
                        ' Suppose the Pago rows have Pago_Id 0 and 1, and the DoctoRelacionado
                        ' rows have Pago_Id 0, 0 and 1. The first Pago then gets two documents and
                        ' the second gets one. Every DoctoRelacionado row is scanned for each
                        ' Pago.
                        If Row2("Pago_Id").ToString = Row("Pago_Id").ToString Then
                            DoctoRelacionado = New CLS_DoctoRelacionado
                            If x.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString = True Then DoctoRelacionado.IdDocumento = Row2("IdDocumento").ToString()
                            If x.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString = True Then DoctoRelacionado.Serie = Row2("Serie").ToString
                            If x.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString = True Then DoctoRelacionado.Folio = Row2("Folio").ToString()
                            If x.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString = True Then DoctoRelacionado.MonedaDR = Row2("MonedaDR").ToString()
                            ' Unlike the other amounts, a non-empty TipoCambioDR is assigned from
                            ' the raw cell object, not from its string.
                            If x.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString = True Then DoctoRelacionado.TipoCambioDR = IIf(Row2("TipoCambioDR").ToString() = "", 0, Row2("TipoCambioDR"))
                            If x.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString = True Then DoctoRelacionado.MetodoDePagoDR = Row2("MetodoDePagoDR").ToString()
                            If x.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString = True Then DoctoRelacionado.NumParcialidad = Row2("NumParcialidad").ToString()
                            If x.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString = True Then DoctoRelacionado.ImpSaldoAnt = IIf(Row2("ImpSaldoAnt").ToString() = "", 0, Row2("ImpSaldoAnt").ToString())
                            If x.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString = True Then DoctoRelacionado.ImpPagado = IIf(Row2("ImpPagado").ToString() = "", 0, Row2("ImpPagado").ToString())
                            If x.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString = True Then DoctoRelacionado.ImpSaldoInsoluto = IIf(Row2("ImpSaldoInsoluto").ToString() = "", 0, Row2("ImpSaldoInsoluto").ToString())
                            ListaDoctos.Add(DoctoRelacionado)
                        End If
                    Next

                    ' When no document matches, Documentos keeps the value the new CLS_Pago
                    ' started with rather than getting an empty list.
                    If ListaDoctos.Count > 0 Then Pago.Documentos = ListaDoctos
                End If

                '-- ImpuestosPago
                If x IsNot Nothing AndAlso x.Tables.Contains("Impuestos") AndAlso x.Tables("Impuestos").Rows.Count > 0 Then
                    ListaImpuestosPago = New List(Of CLS_Impuestos)
                    For Each Row3 As DataRow In x.Tables("Impuestos").Rows
                        ' Only Impuestos rows that carry this Pago's Pago_Id are used. Reading
                        ' that column throws if the Impuestos table has no Pago_Id column.
                        If Row3("Pago_Id").ToString = Row("Pago_Id").ToString Then
                            Dim pagoImp As New CLS_Impuestos
                            If x.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos").ToString = True Then pagoImp.TotalImpuestosRetenidos = IIf(Row3("TotalImpuestosRetenidos").ToString() = "", 0, Row3("TotalImpuestosRetenidos").ToString())
                            If x.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados").ToString = True Then pagoImp.TotalImpuestosTrasladados = IIf(Row3("TotalImpuestosTrasladados").ToString() = "", 0, Row3("TotalImpuestosTrasladados").ToString())
                            ' Retenciones
                            If x IsNot Nothing AndAlso x.Tables.Contains("Retenciones") AndAlso x.Tables("Retenciones").Rows.Count > 0 Then
                                ' Retentions are found through two joins: Retenciones rows that
                                ' match this Impuestos row by Impuestos_Id, then the Retencion
                                ' rows under each of those by Retenciones_Id.
                                ListaRetenciones = New List(Of CLS_Retencion)
                                For Each Row2_1 As DataRow In x.Tables("Retenciones").Rows
                                    If Row2_1("Impuestos_Id").ToString = Row3("Impuestos_Id").ToString Then
                                        If x IsNot Nothing AndAlso x.Tables.Contains("Retencion") AndAlso x.Tables("Retencion").Rows.Count > 0 Then
                                            For Each Row3_1 As DataRow In x.Tables("Retencion").Rows
                                                If Row3_1("Retenciones_Id").ToString = Row2_1("Retenciones_Id").ToString Then
                                                    Dim pagoRet As New CLS_Retencion
                                                    If x.Tables("Retencion").Columns.Contains("Impuesto").ToString = True Then pagoRet.Impuesto = Row3_1("Impuesto").ToString()
                                                    If x.Tables("Retencion").Columns.Contains("Importe").ToString = True Then pagoRet.Importe = IIf(Row3_1("Importe").ToString() = "", 0, Row3_1("Importe").ToString())
                                                    ListaRetenciones.Add(pagoRet)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                ' The list is rebuilt for each Impuestos row, so tax groups never
                                ' share retentions. An empty result leaves Retenciones unset.
                                If ListaRetenciones.Count > 0 Then pagoImp.Retenciones = ListaRetenciones
                            End If
                            ' Traslados
                            If x IsNot Nothing AndAlso x.Tables.Contains("Traslados") AndAlso x.Tables("Traslados").Rows.Count > 0 Then
                                ' Transfers use the same two-step join as retentions, with
                                ' Traslados_Id as the second key.
                                ListaTraslados = New List(Of CLS_Traslado)
                                For Each Row2_2 As DataRow In x.Tables("Traslados").Rows
                                    If Row2_2("Impuestos_Id").ToString = Row3("Impuestos_Id").ToString Then
                                        If x IsNot Nothing AndAlso x.Tables.Contains("Traslado") AndAlso x.Tables("Traslado").Rows.Count > 0 Then
                                            For Each Row3_2 As DataRow In x.Tables("Traslado").Rows
                                                If Row3_2("Traslados_Id").ToString = Row2_2("Traslados_Id").ToString Then
                                                    Dim pagoTras As New CLS_Traslado
                                                    If x.Tables("Traslado").Columns.Contains("Impuesto").ToString = True Then pagoTras.Impuesto = Row3_2("Impuesto").ToString
                                                    If x.Tables("Traslado").Columns.Contains("TipoFactor").ToString = True Then pagoTras.TipoFactor = Row3_2("TipoFactor").ToString
                                                    If x.Tables("Traslado").Columns.Contains("TasaOCuota").ToString = True Then pagoTras.TasaOCuota = IIf(Row3_2("TasaOCuota").ToString() = "", 0, Row3_2("TasaOCuota").ToString())
                                                    If x.Tables("Traslado").Columns.Contains("Importe").ToString = True Then pagoTras.Importe = IIf(Row3_2("Importe").ToString() = "", 0, Row3_2("Importe").ToString())
                                                    ListaTraslados.Add(pagoTras)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                If ListaTraslados.Count > 0 Then pagoImp.Traslados = ListaTraslados
                            End If
                            ' The tax group is added even when it matched no retentions or
                            ' transfers.
                            ListaImpuestosPago.Add(pagoImp)
                        End If
                    Next
                    If ListaImpuestosPago.Count > 0 Then Pago.Impuestos = ListaImpuestosPago
                End If
                Pagos.Add(Pago)
            Next
        End If
        Return Pagos

    End Function

    ''' <summary>
    ''' Passes straight through to the data access object. SuprimirPago uses the returned integer as
    ''' the id of the complement to delete.
    ''' </summary>
    Public Function GetComplementoByNumDocP(ByVal NumDoc As Integer, ByVal BookId As Integer) As Integer
        Return _RecepcionPagosDAO.GetComplementoByNumDocP(NumDoc, BookId)
    End Function

    ''' <summary>
    ''' Writes a comprobante's stored XML into folder and returns only the file name, not the full
    ''' path. It returns an empty string when the XML or the UUID is empty, so only records that
    ''' have a UUID are written.
    ''' </summary>
    Public Function ExportToXML2(ByVal folio As Integer, ByVal folder As String, ByVal FechaAlta As Date)

        Dim comprobante As New Facturak.CLS_ComprobanteInfo()
        Dim ComprobanteBal As New CLS_ComprobanteBAL()

        comprobante = ComprobanteBal.GetComprobanteByNum_DocFecha(folio, FechaAlta)

        If String.IsNullOrEmpty(comprobante.CFDXML) Then Return String.Empty
        If String.IsNullOrEmpty(comprobante.UUID) Then Return String.Empty


        Dim doc As New XmlDocument()
        ' Loading into XmlDocument first means malformed XML throws before any file is created.
        doc.LoadXml(comprobante.CFDXML)

        'Creando dataset de la cadena xml
        Dim stx As New StringReader(comprobante.CFDXML)
        Dim ds As New DataSet()
        ds.ReadXml(stx)

        ' The name is Serie followed by Folio, both from the first Comprobante row: Serie "P" and
        ' Folio "120" give "P120.xml". If the Serie or Folio attribute is missing, its column does
        ' not exist and this line throws.
        Dim fileName As String = $"{ds.Tables("Comprobante").Rows(0)("Serie").ToString()}{ds.Tables("Comprobante").Rows(0)("Folio").ToString() + ".xml"}"
        Dim path As String = System.IO.Path.Combine(folder, fileName)
        ' Save overwrites any existing file with the same name.
        doc.Save(path)
        Return fileName

    End Function

    ''' <summary>
    ''' Deletes the payment complement of a comprobante only when the comprobante has no UUID.
    ''' Pregunta only controls whether the success or failure message is shown; the refusal message
    ''' always appears. The method returns 0 both when it refuses and whenever the DAO reports 0.
    ''' </summary>
    Public Overridable Function SuprimirPago(ByVal idPAG As Integer, ByVal Pregunta As Boolean, ByVal FechaALta As Date) As Integer

        ' This replaces the shared DAO field, so later calls to the other methods of the class use
        ' this instance.
        _RecepcionPagosDAO = New CLS_RecepcionPagosDAO

        Dim comprobante As New Facturak.CLS_ComprobanteInfo()
        Dim ComprobanteBal As New CLS_ComprobanteBAL()
        comprobante = ComprobanteBal.GetComprobanteByNum_DocFecha(idPAG, FechaALta)


        ' A non-empty UUID ends the method before any delete call, with a return of 0.
        If String.IsNullOrEmpty(comprobante.UUID) = False Then
            MessageBox.Show(String.Format("Solo se pueden suprimir los pagos que no estan timbrados.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return 0
        End If


        ' The complement id is looked up with the comprobante's own book id, since the method
        ' takes no book id as an argument.
        Dim ComplementoId As Integer = GetComplementoByNumDocP(idPAG, comprobante.ComprobanteBookId)

        Dim v_resul = _RecepcionPagosDAO.SuprimirPago(ComplementoId)
        ' Any positive result counts as success; zero or a negative value goes to the error
        ' branch.
        If v_resul > 0 Then
            If Pregunta = True Then
                MessageBox.Show("Se ha suprimido el pago correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Else
            If Pregunta = True Then
                MessageBox.Show("Error al suprimir el pago", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
        Return CInt(v_resul)
    End Function

    ''' <summary>
    ''' Returns the DAO's list of payments for the document number and book without changing it.
    ''' </summary>
    Public Function GetComplementoByNumDocMulti(ByVal Num_Doc As Integer, ByVal BookID As Integer) As List(Of CLS_Pago)
        Return _RecepcionPagosDAO.GetComplementoByNumDocmMulti(Num_Doc, BookID)
    End Function

    ''' <summary>
    ''' Returns the DAO's DataTable for the given year, month and issuer RFC; the strings are passed
    ''' on without any checks.
    ''' </summary>
    Public Overridable Function GetRepSubPagosAntgGuardata(ByVal Anio As String, ByVal Mes As String, ByVal RFCEMISOR As String) As DataTable
        Return _RecepcionPagosDAO.GetStoredProcedurePagAntGuardata(Anio, Mes, RFCEMISOR)
    End Function

End Class
End Namespace
