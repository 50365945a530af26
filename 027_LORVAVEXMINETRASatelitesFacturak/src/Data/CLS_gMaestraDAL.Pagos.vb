' Reads one CFDI XML file and turns its payment complement into a list of payment entities, each
' with its related documents and taxes. The file text is first cleaned by the addenda and
' payment-preserving helpers, then parsed into an untyped DataSet whose inferred tables (Pago,
' DoctoRelacionado, Impuestos, Retenciones, Retencion, Traslados, Traslado) are joined by hand on
' the IDPago, Id_Impuestos, Id_Retencion and Id_Traslado columns. The same file is also loaded a
' second time as a typed Comprobante, used only for the issuer RFC. Every optional attribute is
' copied only when its column exists in the inferred schema, and empty numeric text becomes 0.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Namespace Data
Partial Public Class CLS_gMaestraDAL

    ''' <summary>
    ''' Builds one CLS_Pago per row of the Pago table and returns them in file order; with no Pago
    ''' table, or an empty one, it returns an empty list rather than Nothing. Any Item lookup on a
    ''' key column that is not present throws, so a file with DoctoRelacionado or Impuestos rows but
    ''' no IDPago column fails here.
    ''' </summary>
    Public Function GetPagosG(ByVal FileName As String) As List(Of EntityObjects.Complementos.CLS_Pago)

        ' Filled by ReadXml with schema inference, so its tables and columns depend entirely on
        ' which elements and attributes appear in the cleaned XML text.
        Dim _ds As DataSet
        Dim _Pago As EntityObjects.Complementos.CLS_Pago
        Dim _espago20 As Entity.CLS_Pago = New Entity.CLS_Pago()
        Dim _cpoBAL As New CLS_ComplementosPagosBAL()
        ' Holds the XML text that the addenda removal and ConservarPagos calls work on; the
        ' DataSet is parsed from this text, not from the file on disk.
        Dim cfdi As New CLS_ComprobanteInfo
        ' Result list, appended to once per Pago row at the end of each outer iteration.
        Dim _Pagos As New List(Of EntityObjects.Complementos.CLS_Pago)
        Dim _Docto As New EntityObjects.Complementos.CLS_DoctoRelacionado
        ' Replaced with a new list for each payment below, so related documents are never shared
        ' between two payments.
        Dim _Doctos As New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)

        ' The whole file is read as text into the comprobante info object before any parsing takes
        ' place.
        cfdi.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
        Dim _addendaBAL As New CLS_AddendaBAL
        ' Runs on cfdi.CFDXML before ReadXml, so the DataSet is built from the text with the
        ' addenda node already stripped.
        _addendaBAL.RemoveAddendaNode(cfdi)

        Dim ioBAL As New CLS_IoXMLBAL
        ' Also changes cfdi.CFDXML in place; it must run before the StringReader below captures
        ' the text, or its changes would not reach the DataSet.
        ioBAL.ConservarPagos(cfdi)

        ' Wraps the cleaned string so ReadXml can parse it from memory instead of reading the file
        ' again.
        Dim reader As StringReader = New StringReader(cfdi.CFDXML)

        _ds = New DataSet()

        _ds.ReadXml(reader)

        ' Loads the original file a second time as a typed object; only Emisor.Rfc is read from
        ' it, and it is unaffected by the addenda and payment cleaning done above.
        Dim doc As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(FileName)

        Dim _bExiste As Boolean

        ' _ds was just created with New, so this check always passes; the real filters are the
        ' table-exists and row-count tests inside it.
        If Not _ds Is Nothing Then
            If _ds.Tables.Contains("Pago") Then
                If _ds.Tables("Pago").Rows.Count > 0 Then

                    ' One payment entity per Pago row; rows are visited in document order, which
                    ' fixes the order of the returned list.
                    For Each _hydra In _ds.Tables("Pago").Rows
                        _Pago = New EntityObjects.Complementos.CLS_Pago
                        Dim _drPago As DataRow = _hydra
                        ' An inferred table only has a column for an attribute that appears on at
                        ' least one Pago element, so each field is copied only when its column
                        ' exists; otherwise the entity keeps its default.
                        _bExiste = _ds.Tables("Pago").Columns.Contains("FechaPago")
                        ' CBool of the Boolean's string form gives back the same True or False, so
                        ' this test is just the Contains result.
                        If CBool(_bExiste.ToString) Then
                            _Pago.FechaPago = _drPago.Item("FechaPago").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("FormaDePagoP")
                        If CBool(_bExiste.ToString) Then
                            _Pago.FormaDePagoP = _drPago.Item("FormaDePagoP").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("MonedaP")
                        If CBool(_bExiste.ToString) Then
                            _Pago.MonedaP = _drPago.Item("MonedaP").ToString
                        End If

                        ' Reads FormaDePagoP again and overwrites the value set above; the effect
                        ' is that an empty attribute (including DBNull, whose ToString is empty)
                        ' becomes 0 instead of an empty string.
                        _bExiste = _ds.Tables("Pago").Columns.Contains("FormaDePagoP")
                        If CBool(_bExiste.ToString) Then
                            ' IIf evaluates both branches and returns Object, so the chosen value
                            ' is converted to the property's type on assignment.
                            _Pago.FormaDePagoP = IIf(_drPago.Item("FormaDePagoP").ToString = String.Empty, 0, _drPago.Item("FormaDePagoP").ToString)
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("Monto")
                        If CBool(_bExiste.ToString) Then
                            ' Example: a row whose Monto is "1500.00" passes that text through for
                            ' conversion, while a row where the attribute is absent gives DBNull,
                            ' then "", then 0.
                            _Pago.Monto = IIf(_drPago.Item("Monto").ToString = String.Empty, 0, _drPago.Item("Monto").ToString)
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("NumOperacion")
                        If CBool(_bExiste.ToString) Then
                            _Pago.NumOperacion = _drPago.Item("NumOperacion").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd")
                        If CBool(_bExiste.ToString) Then
                            _Pago.RfcEmisorCtaOrd = _drPago.Item("RfcEmisorCtaOrd").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("NomBancoOrdExt")
                        If CBool(_bExiste.ToString) Then
                            _Pago.NomBancoOrdExt = _drPago.Item("NomBancoOrdExt").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("CtaOrdenante")
                        If CBool(_bExiste.ToString) Then
                            _Pago.CtaOrdenante = _drPago.Item("CtaOrdenante").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("RfcEmisorCtaBen")
                        If CBool(_bExiste.ToString) Then
                            _Pago.RfcEmisorCtaBen = _drPago.Item("RfcEmisorCtaBen").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("CtaBeneficiario")
                        If CBool(_bExiste.ToString) Then
                            _Pago.CtaBeneficiario = _drPago.Item("CtaBeneficiario").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("TipoCadPago")
                        If CBool(_bExiste.ToString) Then
                            _Pago.TipoCadPago = _drPago.Item("TipoCadPago").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("CertPago")
                        If CBool(_bExiste.ToString) Then
                            _Pago.CertPago = _drPago.Item("CertPago").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("CadPago")
                        If CBool(_bExiste.ToString) Then
                            _Pago.CadPago = _drPago.Item("CadPago").ToString
                        End If

                        _bExiste = _ds.Tables("Pago").Columns.Contains("SelloPago")
                        If CBool(_bExiste.ToString) Then
                            _Pago.SelloPago = _drPago.Item("SelloPago").ToString
                        End If

                        ' Every payment from the file gets the same issuer RFC, taken from the
                        ' typed Comprobante rather than from the DataSet.
                        _Pago.RFC = doc.Emisor.Rfc

                        If Not _ds Is Nothing Then
                            If _ds.Tables.Contains("DoctoRelacionado") Then
                                If _ds.Tables("DoctoRelacionado").Rows.Count > 0 Then
                                    ' A fresh list per payment; if DoctoRelacionado has rows but
                                    ' none match this payment, Documentos is still set, to an
                                    ' empty list.
                                    _Doctos = New List(Of EntityObjects.Complementos.CLS_DoctoRelacionado)
                                    ' Each payment rescans every DoctoRelacionado row, so the work
                                    ' grows with payments times related documents.
                                    For Each _hydra2 In _ds.Tables("DoctoRelacionado").Rows
                                        Dim _drDocto As DataRow = _hydra2
                                        ' Child rows are tied to their payment by comparing IDPago
                                        ' values as strings; these IDPago, Id_Impuestos,
                                        ' Id_Retencion and Id_Traslado key columns must exist in
                                        ' the tables being joined.
                                        If _drDocto.Item("IDPago").ToString = _drPago.Item("IDPago").ToString Then
                                            _Docto = New EntityObjects.Complementos.CLS_DoctoRelacionado
                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("IdDocumento")
                                            If CBool(_bExiste.ToString) Then
                                                _Docto.IdDocumento = _drDocto.Item("IdDocumento").ToString
                                            End If

                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("Serie")
                                            If CBool(_bExiste.ToString) Then
                                                _Docto.Serie = _drDocto.Item("Serie").ToString
                                            End If

                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("Folio")
                                            If CBool(_bExiste.ToString) Then
                                                _Docto.Folio = _drDocto.Item("Folio").ToString
                                            End If

                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("MonedaDR")
                                            If CBool(_bExiste.ToString) Then
                                                _Docto.MonedaDR = _drDocto.Item("MonedaDR").ToString
                                            End If

                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR")
                                            If CBool(_bExiste.ToString) Then
                                                ' Unlike the other numeric fields, the non-empty
                                                ' branch passes the raw cell object rather than its
                                                ' text, leaving the conversion to the property
                                                ' assignment.
                                                _Docto.TipoCambioDR = IIf(_drDocto.Item("TipoCambioDR").ToString = String.Empty, 0, _drDocto.Item("TipoCambioDR"))
                                            End If

                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR")
                                            If CBool(_bExiste.ToString) Then
                                                _Docto.MetodoDePagoDR = _drDocto.Item("MetodoDePagoDR").ToString
                                            End If

                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad")
                                            If CBool(_bExiste.ToString) Then
                                                _Docto.NumParcialidad = _drDocto.Item("NumParcialidad").ToString
                                            End If

                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt")
                                            If CBool(_bExiste.ToString) Then
                                                ' Empty ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto
                                                ' values all become 0, so a document with no balance
                                                ' attributes reads as zero amounts.
                                                _Docto.ImpSaldoAnt = IIf(_drDocto.Item("ImpSaldoAnt").ToString = String.Empty, 0, _drDocto.Item("ImpSaldoAnt").ToString)
                                            End If

                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("ImpPagado")
                                            If CBool(_bExiste.ToString) Then
                                                _Docto.ImpPagado = IIf(_drDocto.Item("ImpPagado").ToString = String.Empty, 0, _drDocto.Item("ImpPagado").ToString)
                                            End If

                                            _bExiste = _ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto")
                                            If CBool(_bExiste.ToString) Then
                                                _Docto.ImpSaldoInsoluto = IIf(_drDocto.Item("ImpSaldoInsoluto").ToString = String.Empty, 0, _drDocto.Item("ImpSaldoInsoluto").ToString)
                                            End If

                                            ' Only rows whose IDPago matched reach this point;
                                            ' each gets its own new CLS_DoctoRelacionado.
                                            _Doctos.Add(_Docto)
                                        End If
                                    Next
                                    ' Set only when the DoctoRelacionado table exists and has
                                    ' rows; otherwise Documentos keeps whatever default CLS_Pago
                                    ' gives it.
                                    _Pago.Documentos = _Doctos
                                End If
                            End If
                        End If

                        If Not _ds Is Nothing Then
                            If _ds.Tables.Contains("Impuestos") Then
                                If _ds.Tables("Impuestos").Rows.Count > 0 Then
                                    ' One tax object per payment, created outside the row loop, so
                                    ' every matching Impuestos row writes its totals and child
                                    ' lists into this same instance.
                                    Dim _impCpo As New EntityObjects.Complementos.CLS_Impuestos
                                    ' The list is created per payment; each matching Impuestos row
                                    ' adds the shared _impCpo to it.
                                    Dim _impCpos As New List(Of EntityObjects.Complementos.CLS_Impuestos)
                                    For Each _hydra3 In _ds.Tables("Impuestos").Rows
                                        Dim _drImpPago As DataRow = _hydra3
                                        ' Impuestos rows are matched to the payment on IDPago, in
                                        ' the same way as related documents.
                                        If _drImpPago.Item("IDPago").ToString = _drPago.Item("IDPago").ToString Then
                                            _bExiste = _ds.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos")
                                            If CBool(_bExiste.ToString) Then
                                                ' An empty total becomes 0; a missing column leaves
                                                ' the property at its default.
                                                _impCpo.TotalImpuestosRetenidos = IIf(_drImpPago.Item("TotalImpuestosRetenidos").ToString = String.Empty, 0, _drImpPago.Item("TotalImpuestosRetenidos").ToString)
                                            End If
                                            _bExiste = _ds.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados")
                                            If CBool(_bExiste.ToString) Then
                                                _impCpo.TotalImpuestosTrasladados = IIf(_drImpPago.Item("TotalImpuestosTrasladados").ToString = String.Empty, 0, _drImpPago.Item("TotalImpuestosTrasladados").ToString)
                                            End If
                                            If Not _ds Is Nothing Then
                                                If _ds.Tables.Contains("Retenciones") Then
                                                    If _ds.Tables("Retenciones").Rows.Count > 0 Then
                                                        ' Retenciones rows are the link between an Impuestos
                                                        ' row (Id_Impuestos) and its Retencion rows
                                                        ' (Id_Retencion), so this is a two-level join.
                                                        For Each _hydraRets In _ds.Tables("Retenciones").Rows
                                                            Dim _drRets As DataRow = _hydraRets
                                                            ' Only Retenciones rows belonging to the current
                                                            ' Impuestos row are followed down to their Retencion
                                                            ' rows.
                                                            If _drRets.Item("Id_Impuestos").ToString = _drImpPago.Item("Id_Impuestos").ToString Then
                                                                If Not _ds Is Nothing Then
                                                                    If _ds.Tables.Contains("Retencion") Then
                                                                        If _ds.Tables("Retencion").Rows.Count > 0 Then
                                                                            Dim _ret As New EntityObjects.Complementos.CLS_Retencion
                                                                            ' A new list is built for each matching Retenciones
                                                                            ' row and assigned below, so with several matching
                                                                            ' Retenciones rows the list from the last one is
                                                                            ' what remains.
                                                                            Dim _rets As New List(Of EntityObjects.Complementos.CLS_Retencion)
                                                                            For Each _hydra4 In _ds.Tables("Retencion").Rows
                                                                                Dim _drRetPago As DataRow = _hydra4
                                                                                ' Selects the individual withholding rows whose
                                                                                ' Id_Retencion matches the linking row; each becomes
                                                                                ' a new CLS_Retencion.
                                                                                If _drRetPago.Item("Id_Retencion").ToString = _drRets.Item("Id_Retencion").ToString Then
                                                                                    _ret = New EntityObjects.Complementos.CLS_Retencion
                                                                                    _bExiste = _ds.Tables("Retencion").Columns.Contains("Impuesto")
                                                                                    If CBool(_bExiste.ToString) Then
                                                                                        _ret.Impuesto = _drRetPago.Item("Impuesto").ToString
                                                                                    End If
                                                                                    _bExiste = _ds.Tables("Retencion").Columns.Contains("Importe")
                                                                                    If CBool(_bExiste.ToString) Then
                                                                                        ' An empty Importe is stored as 0, otherwise the
                                                                                        ' text is converted by the assignment.
                                                                                        _ret.Importe = IIf(_drRetPago.Item("Importe").ToString = String.Empty, 0, _drRetPago.Item("Importe").ToString)
                                                                                    End If

                                                                                    _rets.Add(_ret)
                                                                                End If
                                                                            Next
                                                                            ' Set even when no Retencion row matched, in which
                                                                            ' case Retenciones becomes an empty list.
                                                                            _impCpo.Retenciones = _rets
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If

                                            If Not _ds Is Nothing Then
                                                If _ds.Tables.Contains("Traslados") Then
                                                    If _ds.Tables("Traslados").Rows.Count > 0 Then
                                                        ' Transferred taxes follow the same two-level
                                                        ' pattern as withholdings: Traslados links on
                                                        ' Id_Impuestos, then Traslado on Id_Traslado.
                                                        For Each _hydraTras In _ds.Tables("Traslados").Rows
                                                            Dim _drTras As DataRow = _hydraTras
                                                            ' Limits the scan to Traslados rows belonging to the
                                                            ' current Impuestos row.
                                                            If _drTras.Item("Id_Impuestos").ToString = _drImpPago.Item("Id_Impuestos").ToString Then
                                                                If Not _ds Is Nothing Then
                                                                    If _ds.Tables.Contains("Traslado") Then
                                                                        If _ds.Tables("Traslado").Rows.Count > 0 Then
                                                                            Dim _tras As New EntityObjects.Complementos.CLS_Traslado
                                                                            ' As with withholdings, a new list per matching
                                                                            ' Traslados row, so the last matching linking row
                                                                            ' decides what is stored.
                                                                            Dim _tra As New List(Of EntityObjects.Complementos.CLS_Traslado)
                                                                            For Each _hydra5 In _ds.Tables("Traslado").Rows
                                                                                Dim _drTrapa As DataRow = _hydra5
                                                                                ' Each Traslado row whose Id_Traslado matches
                                                                                ' becomes its own CLS_Traslado, so no instance is
                                                                                ' shared between entries.
                                                                                If _drTrapa.Item("Id_Traslado").ToString = _drTras.Item("Id_Traslado").ToString Then
                                                                                    _tras = New EntityObjects.Complementos.CLS_Traslado
                                                                                    _bExiste = _ds.Tables("Traslado").Columns.Contains("Impuesto")
                                                                                    If CBool(_bExiste.ToString) Then
                                                                                        _tras.Impuesto = _drTrapa.Item("Impuesto").ToString
                                                                                    End If
                                                                                    _bExiste = _ds.Tables("Traslado").Columns.Contains("TipoFactor")
                                                                                    If CBool(_bExiste.ToString) Then
                                                                                        _tras.TipoFactor = _drTrapa.Item("TipoFactor").ToString
                                                                                    End If
                                                                                    _bExiste = _ds.Tables("Traslado").Columns.Contains("TasaOCuota")
                                                                                    If CBool(_bExiste.ToString) Then
                                                                                        ' An empty TasaOCuota becomes 0, for example when
                                                                                        ' the attribute is absent on this element but
                                                                                        ' present on another, so that the column exists.
                                                                                        _tras.TasaOCuota = IIf(_drTrapa.Item("TasaOCuota").ToString = String.Empty, 0, _drTrapa.Item("TasaOCuota").ToString)
                                                                                    End If
                                                                                    _bExiste = _ds.Tables("Traslado").Columns.Contains("Importe")
                                                                                    If CBool(_bExiste.ToString) Then
                                                                                        _tras.Importe = IIf(_drTrapa.Item("Importe").ToString = String.Empty, 0, _drTrapa.Item("Importe").ToString)
                                                                                    End If

                                                                                    _tra.Add(_tras)
                                                                                End If
                                                                            Next
                                                                            ' Assigned to the shared tax object even if no
                                                                            ' Traslado row matched, leaving an empty list.
                                                                            _impCpo.Traslados = _tra
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If

                                            ' Added once per matching Impuestos row; because
                                            ' _impCpo is the single instance created above, a
                                            ' repeated match adds the same object again.
                                            _impCpos.Add(_impCpo)
                                        End If
                                        ' Assigned after every Impuestos row, matched or not, so
                                        ' once the Impuestos table has rows each payment gets a
                                        ' list, possibly empty.
                                        _Pago.Impuestos = _impCpos
                                    Next
                                End If
                            End If
                        End If

                        ' The payment is added with whatever children were found; a payment with
                        ' no matching child rows is still returned.
                        _Pagos.Add(_Pago)
                    Next
                End If
            End If
        End If

        ' The list holds exactly one entry per Pago row in the inferred DataSet, in document
        ' order.
        Return _Pagos
    End Function

End Class
End Namespace
