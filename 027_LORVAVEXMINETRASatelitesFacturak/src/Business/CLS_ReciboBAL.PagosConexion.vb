' Loads a payment-complement CFDI, either from a file or from an XML string, and turns it into a
' DataSet. It then writes its payment tree to the database level by level through
' CLS_ComplementosPagosBAL. Each Pago row is saved with Insert2, and the value that call returns
' becomes the OperacionId of that payment's related documents (Insert3) and tax summaries
' (Insert4). The value Insert4 returns in turn becomes the OperacionId of the withheld taxes
' (Insert5) and transferred taxes (Insert6) beneath it. Child rows are tied to their parent by
' comparing key columns as strings, so parents are always inserted before their children.
Imports LORVAVEX.MINETRA.CoreFoundation.CXC.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CXC.Entity
Imports System.ServiceModel.Dispatcher
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Foundation
Imports LORVAVEX.MINETRA.CoreFoundation.ComboBox
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.Core
Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' FileName holds a path when esArchivo is True and the XML text itself when it is False. The
    ''' id is stored as OperacionId on every Pago row, and the same connection string goes to every
    ''' insert call.
    ''' </summary>
    Public Function Save3_3Pagos(FileName As String, id As Integer, ConexionDataBase As String, esArchivo As Boolean) As String

        Dim maestra = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
        maestra.ConnectionString = ConexionDataBase
        Dim PagosInfo As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo
        Dim pagoInfo As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago
        Dim PagosBAL = New CLS_ComplementosPagosBAL
        Dim IdPago = 0
        Dim IdImp = 0

        Dim CFD As New CLS_ComprobanteInfo

        ' Either branch leaves the raw XML in CFD.CFDXML, which is the only input the later steps
        ' read.
        If esArchivo = True Then
            CFD.CFDXML = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
        Else
            CFD.CFDXML = FileName

        End If

        ' The addenda removal and ConservarPagos both receive the same CFD object and run before
        ' parsing, so whatever they change in it is what ReadXml sees.
        Dim addendaBAL As New BusinessLayer.CLS_AddendaBAL
        addendaBAL.RemoveAddendaNode(CFD)

        Dim IoXmlBAL As New CLS_IoXMLBAL
        IoXmlBAL.ConservarPagos(CFD)

        ' ReadXml infers a separate flat table for each repeated element, such as Pago,
        ' DoctoRelacionado, Impuestos, Retenciones, Retencion, Traslados and Traslado. The nested
        ' loops below rebuild their hierarchy from the ID columns.
        Dim lector33 As New IO.StringReader(CFD.CFDXML)
        Dim ds = New DataSet
        ds.ReadXml(lector33)

        Dim PagoDS As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago
        Dim existe As Boolean
        Dim DoctoRDS As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado
        If ds IsNot Nothing Then
            ' Without a non-empty Pago table, nothing is inserted and the function returns
            ' Nothing.
            If ds.Tables.Contains("Pago") AndAlso ds.Tables("Pago").Rows.Count > 0 Then

                For Each row As DataRow In ds.Tables("Pago").Rows
                    Dim tmpDr As System.Data.DataRow = row
                    ' Each field is copied only when the column exists. The check is per table,
                    ' not per row, so a missing column is missing for every row and that property
                    ' of the reused PagoDS keeps its initial value.
                    existe = ds.Tables("Pago").Columns.Contains("FechaPago")
                    If existe.ToString = True Then PagoDS.FechaPago = tmpDr("FechaPago").ToString

                    existe = ds.Tables("Pago").Columns.Contains("FormaDePagoP")
                    If existe.ToString = True Then PagoDS.FormaDePagoP = tmpDr("FormaDePagoP").ToString

                    existe = ds.Tables("Pago").Columns.Contains("MonedaP")
                    If existe.ToString = True Then PagoDS.MonedaP = tmpDr("MonedaP").ToString

                    existe = ds.Tables("Pago").Columns.Contains("FormaDePagoP")
                    ' This repeats the earlier FormaDePagoP copy, and the later assignment wins,
                    ' so an empty FormaDePagoP ends up as 0 instead of an empty string.
                    If existe.ToString = True Then PagoDS.FormaDePagoP = IIf(tmpDr("FormaDePagoP").ToString = String.Empty, 0, tmpDr("FormaDePagoP").ToString)

                    existe = ds.Tables("Pago").Columns.Contains("Monto")
                    ' IIf evaluates both arguments before choosing. An empty Monto becomes 0,
                    ' while a value such as "150.00" is handed to the property as text, and the
                    ' property's type decides the conversion.
                    If existe.ToString = True Then PagoDS.Monto = IIf(tmpDr("Monto").ToString = String.Empty, 0, tmpDr("Monto").ToString)

                    existe = ds.Tables("Pago").Columns.Contains("NumOperacion")
                    If existe.ToString = True Then PagoDS.NumOperacion = tmpDr("NumOperacion").ToString

                    existe = ds.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd")
                    If existe.ToString = True Then PagoDS.RfcEmisorCtaOrd = tmpDr("RfcEmisorCtaOrd").ToString

                    existe = ds.Tables("Pago").Columns.Contains("NomBancoOrdExt")
                    If existe.ToString = True Then PagoDS.NomBancoOrdExt = tmpDr("NomBancoOrdExt").ToString

                    existe = ds.Tables("Pago").Columns.Contains("CtaOrdenante")
                    If existe.ToString = True Then PagoDS.CtaOrdenante = tmpDr("CtaOrdenante").ToString

                    existe = ds.Tables("Pago").Columns.Contains("RfcEmisorCtaBen")
                    If existe.ToString = True Then PagoDS.RfcEmisorCtaBen = tmpDr("RfcEmisorCtaBen").ToString

                    existe = ds.Tables("Pago").Columns.Contains("CtaBeneficiario")
                    If existe.ToString = True Then PagoDS.CtaBeneficiario = tmpDr("CtaBeneficiario").ToString

                    existe = ds.Tables("Pago").Columns.Contains("TipoCadPago")
                    If existe.ToString = True Then PagoDS.TipoCadPago = tmpDr("TipoCadPago").ToString

                    existe = ds.Tables("Pago").Columns.Contains("CertPago")
                    If existe.ToString = True Then PagoDS.CertPago = tmpDr("CertPago").ToString

                    existe = ds.Tables("Pago").Columns.Contains("CadPago")
                    If existe.ToString = True Then PagoDS.CadPago = tmpDr("CadPago").ToString

                    existe = ds.Tables("Pago").Columns.Contains("SelloPago")
                    If existe.ToString = True Then PagoDS.SelloPago = tmpDr("SelloPago").ToString

                    ' Every Pago row gets the caller's id. RFC comes from the first Comprobante
                    ' row, so XML without a Comprobante table or a Receptor_Rfc column throws here
                    ' before this payment is inserted.
                    PagoDS.OperacionId = id
                    PagoDS.RFC = ds.Tables("Comprobante").Rows(0)("Receptor_Rfc")
                    ' The result of Insert2 is kept in IdPago and becomes the parent key for this
                    ' payment's related documents and tax rows.
                    IdPago = PagosBAL.Insert2(PagoDS, ConexionDataBase)
                    If ds IsNot Nothing AndAlso ds.Tables.Contains("DoctoRelacionado") AndAlso ds.Tables("DoctoRelacionado").Rows.Count > 0 Then
                        For Each rowDoctoRelacionado As DataRow In ds.Tables("DoctoRelacionado").Rows
                            Dim trmpDr2 As DataRow = rowDoctoRelacionado
                            ' For example, a Pago row with IDPago "0" picks up every
                            ' DoctoRelacionado row whose IDPago is also "0", and rows of other
                            ' payments are skipped. Both tables need an IDPago column, or the row
                            ' indexer throws.
                            If trmpDr2("IDPago").ToString = tmpDr("IDPago").ToString Then
                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("IdDocumento")
                                If existe.ToString = True Then DoctoRDS.IdDocumento = trmpDr2("IdDocumento").ToString

                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("Serie")
                                If existe.ToString = True Then DoctoRDS.Serie = trmpDr2("Serie").ToString

                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("Folio")
                                If existe.ToString = True Then DoctoRDS.Folio = trmpDr2("Folio").ToString

                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("MonedaDR")
                                If existe.ToString = True Then DoctoRDS.MonedaDR = trmpDr2("MonedaDR").ToString

                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR")
                                ' Unlike its neighbours, a non-empty TipoCambioDR is passed as the
                                ' raw cell value rather than its string form.
                                If existe.ToString = True Then DoctoRDS.TipoCambioDR = IIf(trmpDr2("TipoCambioDR").ToString = String.Empty, 0, trmpDr2("TipoCambioDR"))

                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR")
                                If existe.ToString = True Then DoctoRDS.MetodoDePagoDR = trmpDr2("MetodoDePagoDR").ToString

                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad")
                                If existe.ToString = True Then DoctoRDS.NumParcialidad = trmpDr2("NumParcialidad").ToString

                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt")
                                If existe.ToString = True Then DoctoRDS.ImpSaldoAnt = IIf(trmpDr2("ImpSaldoAnt").ToString = String.Empty, 0, trmpDr2("ImpSaldoAnt").ToString)
                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("ImpPagado")
                                If existe.ToString = True Then DoctoRDS.ImpPagado = IIf(trmpDr2("ImpPagado").ToString = String.Empty, 0, trmpDr2("ImpPagado").ToString)

                                existe = ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto")
                                If existe.ToString = True Then DoctoRDS.ImpSaldoInsoluto = IIf(trmpDr2("ImpSaldoInsoluto").ToString = String.Empty, 0, trmpDr2("ImpSaldoInsoluto").ToString)

                                ' The same DoctoRDS instance is refilled and passed to Insert3 for
                                ' each matching row, with OperacionId pointing at the payment
                                ' saved above.
                                DoctoRDS.OperacionId = IdPago
                                PagosBAL.Insert3(DoctoRDS, ConexionDataBase)
                            End If


                        Next
                    End If

                    If ds IsNot Nothing AndAlso ds.Tables.Contains("Impuestos") AndAlso ds.Tables("Impuestos").Rows.Count > 0 Then
                        ' ObjImpuestos is created once per payment and refilled for each Impuestos
                        ' row that belongs to it.
                        Dim ObjImpuestos As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos
                        For Each rowImpuestos As DataRow In ds.Tables("Impuestos").Rows
                            Dim trmpDr As DataRow = rowImpuestos
                            ' Impuestos rows are matched to the current payment by IDPago, just as
                            ' related documents are.
                            If trmpDr("IDPago").ToString = tmpDr("IDPago").ToString Then
                                existe = ds.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos")
                                If existe.ToString = True Then ObjImpuestos.TotalImpuestosRetenidos = IIf(trmpDr("TotalImpuestosRetenidos").ToString = String.Empty, 0, trmpDr("TotalImpuestosRetenidos").ToString)

                                existe = ds.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados")
                                If existe.ToString = True Then ObjImpuestos.TotalImpuestosTrasladados = IIf(trmpDr("TotalImpuestosTrasladados").ToString = String.Empty, 0, trmpDr("TotalImpuestosTrasladados").ToString)

                                ' Insert4's result in IdImp is the parent key for both the
                                ' Retencion and Traslado rows under this Impuestos row. It is
                                ' overwritten when the next matching Impuestos row is saved.
                                ObjImpuestos.OperacionId = IdPago
                                IdImp = PagosBAL.Insert4(ObjImpuestos, ConexionDataBase)


                                ' Withheld taxes are reached in two hops: Impuestos to Retenciones
                                ' by IDImpuestos, then Retenciones to Retencion by IDRetenciones.
                                ' Only Retencion rows are saved, and the Retenciones rows just
                                ' carry the link.
                                If ds IsNot Nothing AndAlso ds.Tables.Contains("Retenciones") AndAlso ds.Tables("Retenciones").Rows.Count > 0 Then
                                    For Each rowRetenciones As DataRow In ds.Tables("Retenciones").Rows
                                        Dim trmpDr2 As DataRow = rowRetenciones
                                        If trmpDr2("IDImpuestos").ToString = trmpDr("IDImpuestos").ToString Then

                                            If ds IsNot Nothing AndAlso ds.Tables.Contains("Retencion") AndAlso ds.Tables("Retencion").Rows.Count > 0 Then
                                                Dim ObjRetencion As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion
                                                For Each rowRetencion As DataRow In ds.Tables("Retencion").Rows
                                                    Dim trmpDr3 As DataRow = rowRetencion
                                                    ' For example, a Retenciones row with IDImpuestos
                                                    ' "0" and IDRetenciones "0" causes every Retencion
                                                    ' row whose IDRetenciones is "0" to be inserted with
                                                    ' OperacionId set to IdImp.
                                                    If trmpDr3("IDRetenciones").ToString = trmpDr2("IDRetenciones").ToString Then

                                                        existe = ds.Tables("Retencion").Columns.Contains("Impuesto")
                                                        If existe.ToString = True Then ObjRetencion.Impuesto = trmpDr3("Impuesto").ToString

                                                        existe = ds.Tables("Retencion").Columns.Contains("Importe")
                                                        If existe.ToString = True Then ObjRetencion.Importe = IIf(trmpDr3("Importe").ToString = String.Empty, 0, trmpDr3("Importe").ToString)

                                                        ' Each withheld tax is tied to the Impuestos row
                                                        ' saved above, not directly to the payment.
                                                        ObjRetencion.OperacionId = IdImp
                                                        PagosBAL.Insert5(ObjRetencion, ConexionDataBase)
                                                    End If
                                                Next

                                            End If
                                        End If

                                    Next
                                End If

                                ' This follows the same two-hop walk as the withholdings, going
                                ' through Traslados by IDImpuestos and then Traslado by
                                ' IDTraslados.
                                If ds IsNot Nothing AndAlso ds.Tables.Contains("Traslados") AndAlso ds.Tables("Traslados").Rows.Count > 0 Then
                                    For Each rowTraslados As DataRow In ds.Tables("Traslados").Rows
                                        Dim trmpDr2 As DataRow = rowTraslados
                                        If trmpDr2("IDImpuestos").ToString = trmpDr("IDImpuestos").ToString Then

                                            If ds IsNot Nothing AndAlso ds.Tables.Contains("Traslado") AndAlso ds.Tables("Traslado").Rows.Count > 0 Then
                                                Dim ObjTraslado As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado
                                                For Each rowTraslado As DataRow In ds.Tables("Traslado").Rows
                                                    Dim trmpDr3 As DataRow = rowTraslado
                                                    ' ObjTraslado is created once per matching Traslados
                                                    ' row and refilled for each Traslado row linked to
                                                    ' it.
                                                    If trmpDr3("IDTraslados").ToString = trmpDr2("IDTraslados").ToString Then

                                                        existe = ds.Tables("Traslado").Columns.Contains("Impuesto")
                                                        If existe.ToString = True Then ObjTraslado.Impuesto = trmpDr3("Impuesto").ToString

                                                        existe = ds.Tables("Traslado").Columns.Contains("TipoFactor")
                                                        If existe.ToString = True Then ObjTraslado.TipoFactor = trmpDr3("TipoFactor").ToString

                                                        existe = ds.Tables("Traslado").Columns.Contains("TasaOCuota")
                                                        ' An empty TasaOCuota becomes 0, while a value such
                                                        ' as "0.160000" is passed on as text.
                                                        If existe.ToString = True Then ObjTraslado.TasaOCuota = IIf(trmpDr3("TasaOCuota").ToString = String.Empty, 0, trmpDr3("TasaOCuota").ToString)

                                                        existe = ds.Tables("Traslado").Columns.Contains("Importe")
                                                        If existe.ToString = True Then ObjTraslado.Importe = IIf(trmpDr3("Importe").ToString = String.Empty, 0, trmpDr3("Importe").ToString)

                                                        ' Like withholdings, each transferred tax points at
                                                        ' the Impuestos row saved above through IdImp.
                                                        ObjTraslado.OperacionId = IdImp
                                                        PagosBAL.Insert6(ObjTraslado, ConexionDataBase)
                                                    End If
                                                Next

                                            End If
                                        End If

                                    Next
                                End If

                            End If
                        Next
                    End If
                Next
            End If

        End If
        ' Nothing is returned on every path, including after all inserts succeed, so the result
        ' tells the caller nothing about what was stored.
        Return Nothing
    End Function
End Class
End Namespace
