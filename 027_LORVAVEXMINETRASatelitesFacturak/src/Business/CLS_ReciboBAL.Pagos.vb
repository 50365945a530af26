' Imports a version 3.3 comprobante XML file that carries payments into the payments complement
' tables, and fills a payroll receipt row from a parsed comprobante. Save3_3Pagos reads the file,
' strips the addenda and loads the text into a DataSet. It then walks the Pago, DoctoRelacionado,
' Impuestos, retention and transfer tables, inserting each level through one
' CLS_ComplementosPagosBAL. The id returned by each insert becomes the parent key of the rows
' beneath it. SavePagos_Recibo copies header data from a Comprobante and employee data from a
' NominaEntity into a caller-supplied DataRow, then derives a payroll key from values already
' written to that row.
Imports System.IO
Imports System.Data
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.CERTIFICACION
Imports LORVAVEX.EVRERA.Exceptions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Tools
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.eFacturasException
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CFDLib.Entities
Imports SpreadsheetGear
Imports itextsharp
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.General

Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Takes the path of the XML file and the id that is stored as OperacionId on every
        ''' payment, and as ComprobanteId when BookName is given. Is_eFact_ReceivedCFD is passed
        ''' unchanged to every insert. All the work happens through the inserts, and the function
        ''' always returns Nothing.
        ''' </summary>
        Public Function Save3_3Pagos(ByVal FileName As String, ByVal id As Integer, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False, Optional ByVal BookName As String = "") As String
            Dim Pago As New CLS_ComplementosPagosInfo
            Dim ds As DataSet
            Dim ComplementosPagosBAL As CLS_ComplementosPagosBAL
            ' One BAL instance, sharing this object's connection string, performs every insert
            ' below, so all rows go through the same connection settings.
            ComplementosPagosBAL = New CLS_ComplementosPagosBAL With {.ConnectionString = Me.ConnectionString}

            Dim operacionId As Integer = 0
            Dim OperacionId_DocRel As Integer = 0
            Dim _cmpObj As New CLS_ComprobanteInfo()
            ' PagoP and DR are created once and reused. Each Pago or DoctoRelacionado row
            ' overwrites only the fields whose columns exist before the object is inserted.
            Dim PagoP As New entity.CLS_Pago 'Pago
            Dim DR As New entity.CLS_DoctoRelacionado   'Entity de DoctoRelacionado
            ' Holds the result of each Columns.Contains check. The CBool(ListadoPagos.ToString)
            ' tests below turn True/False into text and back, so they are equivalent to testing
            ' ListadoPagos directly.
            Dim ListadoPagos As Boolean


            ' The raw text is kept on the comprobante object so that the addenda removal and
            ' ConservarPagos steps can work on it before it is parsed.
            _cmpObj.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
            Dim dlilbas As New CLS_AddendaBAL
            ' Addenda removal happens before parsing, so the DataSet below is built from the XML
            ' without the addenda node.
            dlilbas.RemoveAddendaNode(_cmpObj)


            Dim iobas As New CLS_IoXMLBAL


            ' Runs on the same object after addenda removal; the DataSet is read from whatever
            ' CFDXML holds after both calls.
            iobas.ConservarPagos(_cmpObj)


            Dim reader As New StringReader(_cmpObj.CFDXML)
            ds = New DataSet()
            ' ReadXml infers the schema, so each repeated element becomes its own table and rows
            ' are linked only by the Id columns compared below. A table whose element never
            ' appears in the XML is simply absent, which is why every level checks Tables.Contains
            ' before reading.
            ds.ReadXml(reader)

            ' The file is parsed a second time into a typed Comprobante only to read the issuer
            ' RFC. This parse reads FileName itself, not the text with the addenda removed.
            Dim cfd As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileName)

            'Entity Pagos
            If Not ds Is Nothing AndAlso ds.Tables.Contains("Pago") AndAlso ds.Tables("Pago").Rows.Count > 0 Then
                ' Each Pago row is inserted before its children, because the id returned by that
                ' insert becomes the parent key for its related documents and tax blocks.
                For Each Pagorow As DataRow In ds.Tables("Pago").Rows
                    ' Optional attributes may be missing from the inferred table, so each field is
                    ' copied only when its column exists. Reading a missing column by name would
                    ' throw ArgumentException.
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("FechaPago")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.FechaPago = Pagorow("FechaPago").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("FormaDePagoP")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.FormaDePagoP = Pagorow("FormaDePagoP").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("MonedaP")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.MonedaP = Pagorow("MonedaP").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("FormaDePagoP")
                    If CBool(ListadoPagos.ToString) Then
                        ' FormaDePagoP is read a second time so that an empty value is stored as 0
                        ' instead of an empty string, overriding the assignment above.
                        PagoP.FormaDePagoP = IIf(Pagorow("FormaDePagoP").ToString = String.Empty, 0, Pagorow("FormaDePagoP").ToString)
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("Monto")
                    If CBool(ListadoPagos.ToString) Then
                        ' IIf evaluates both branches and returns Object. An empty Monto becomes
                        ' 0; otherwise the text, for example "1500.00", is converted to the
                        ' property's type on assignment.
                        PagoP.Monto = IIf(Pagorow("Monto").ToString = String.Empty, 0, Pagorow("Monto").ToString)
                    End If

                    ListadoPagos = ds.Tables("Pago").Columns.Contains("NumOperacion")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.NumOperacion = Pagorow("NumOperacion").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.RfcEmisorCtaOrd = Pagorow("RfcEmisorCtaOrd").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("NomBancoOrdExt")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.NomBancoOrdExt = Pagorow("NomBancoOrdExt").ToString
                    End If

                    ListadoPagos = ds.Tables("Pago").Columns.Contains("CtaOrdenante")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.CtaOrdenante = Pagorow("CtaOrdenante").ToString
                    End If

                    ListadoPagos = ds.Tables("Pago").Columns.Contains("RfcEmisorCtaBen")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.RfcEmisorCtaBen = Pagorow("RfcEmisorCtaBen").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("CtaBeneficiario")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.CtaBeneficiario = Pagorow("CtaBeneficiario").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("TipoCadPago")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.TipoCadPago = Pagorow("TipoCadPago").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("CertPago")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.CertPago = Pagorow("CertPago").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("CadPago")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.CadPago = Pagorow("CadPago").ToString
                    End If
                    ListadoPagos = ds.Tables("Pago").Columns.Contains("SelloPago")
                    If CBool(ListadoPagos.ToString) Then
                        PagoP.SelloPago = Pagorow("SelloPago").ToString
                    End If
                    ' Every payment gets the id passed in and the issuer RFC taken from the typed
                    ' parse.
                    PagoP.OperacionId = id
                    PagoP.RFC = cfd.Emisor.Rfc

                    ' The comprobante id and the book id found by GetBookId are attached only when
                    ' a book name is given. Otherwise those fields keep whatever value PagoP
                    ' already had.
                    If BookName <> String.Empty Then
                        Dim bloq = New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
                        Dim IdBookDefault As Integer = bloq.GetBookId(BookName)
                        PagoP.ComprobanteId = id
                        PagoP.ComprobanteBookId = IdBookDefault

                    End If
                    ' Insert2 returns the id that links this payment's DoctoRelacionado and
                    ' Impuestos rows to it, so it must run before either child loop.
                    operacionId = ComplementosPagosBAL.Insert2(PagoP, Is_eFact_ReceivedCFD)
                    ' Both child levels are handled inside the payment loop, so each runs once per
                    ' Pago row.
                    If Not ds Is Nothing AndAlso ds.Tables.Contains("DoctoRelacionado") AndAlso ds.Tables("DoctoRelacionado").Rows.Count > 0 Then
                        ' The whole DoctoRelacionado table is scanned for every payment, and only
                        ' rows whose IdPago text equals the payment's IdPago are inserted. The
                        ' comparison is on ToString, so a DBNull on both sides matches as empty
                        ' text.
                        For Each DoctoRelacionadorow As DataRow In ds.Tables("DoctoRelacionado").Rows
                            'Si el ID del pago y el docto corresponden entonces entra a la funcion 
                            If DoctoRelacionadorow("IdPago").ToString = Pagorow("IdPago").ToString Then
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("IdDocumento")
                                If CBool(ListadoPagos.ToString) Then
                                    DR.IdDocumento = DoctoRelacionadorow("IdDocumento").ToString
                                End If
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("Serie")
                                If CBool(ListadoPagos.ToString) Then
                                    DR.Serie = DoctoRelacionadorow("Serie").ToString
                                End If
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("Folio")
                                If CBool(ListadoPagos.ToString) Then
                                    DR.Folio = DoctoRelacionadorow("Folio").ToString
                                End If
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("MonedaDR")
                                If CBool(ListadoPagos.ToString) Then
                                    DR.MonedaDR = DoctoRelacionadorow("MonedaDR").ToString
                                End If
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR")
                                If CBool(ListadoPagos.ToString) Then
                                    ' Unlike the other amounts, the non-empty branch passes the
                                    ' column value itself rather than its text. An empty
                                    ' TipoCambioDR still becomes 0.
                                    DR.TipoCambioDR = IIf(DoctoRelacionadorow("TipoCambioDR").ToString = String.Empty, 0, DoctoRelacionadorow("TipoCambioDR"))
                                End If
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR")
                                If CBool(ListadoPagos.ToString) Then
                                    DR.MetodoDePagoDR = DoctoRelacionadorow("MetodoDePagoDR").ToString
                                End If
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad")
                                If CBool(ListadoPagos.ToString) Then
                                    DR.NumParcialidad = DoctoRelacionadorow("NumParcialidad").ToString
                                End If
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt")
                                If CBool(ListadoPagos.ToString) Then
                                    ' Empty ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto values are
                                    ' each stored as 0.
                                    DR.ImpSaldoAnt = IIf(DoctoRelacionadorow("ImpSaldoAnt").ToString = String.Empty, 0, DoctoRelacionadorow("ImpSaldoAnt").ToString)
                                End If
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("ImpPagado")
                                If CBool(ListadoPagos.ToString) Then
                                    DR.ImpPagado = IIf(DoctoRelacionadorow("ImpPagado").ToString = String.Empty, 0, DoctoRelacionadorow("ImpPagado").ToString)
                                End If
                                ListadoPagos = ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto")
                                If CBool(ListadoPagos.ToString) Then
                                    DR.ImpSaldoInsoluto = IIf(DoctoRelacionadorow("ImpSaldoInsoluto").ToString = String.Empty, 0, DoctoRelacionadorow("ImpSaldoInsoluto").ToString)
                                End If

                                ' The related document is tied to the payment by the id Insert2
                                ' returned, not by the IdPago value from the XML.
                                DR.OperacionId = operacionId
                                ComplementosPagosBAL.Insert3(DR, Is_eFact_ReceivedCFD)
                            End If
                        Next
                    End If
                    If Not ds Is Nothing AndAlso ds.Tables.Contains("Impuestos") AndAlso ds.Tables("Impuestos").Rows.Count > 0 Then
                        ' A new Impuestos entity is created for each payment and reused across
                        ' that payment's matching Impuestos rows.
                        Dim Imp As New entity.CLS_Impuestos 'Entity de Impuestos
                        For Each Impusto As DataRow In ds.Tables("Impuestos").Rows
                            'Si el ID del pago y el docto corresponden entonces entra a la funcion 
                            If Impusto("IdPago").ToString = Pagorow("IdPago").ToString Then
                                ListadoPagos = ds.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos")
                                If CBool(ListadoPagos.ToString) Then
                                    Imp.TotalImpuestosRetenidos = IIf(Impusto("TotalImpuestosRetenidos").ToString = String.Empty, 0, Impusto("TotalImpuestosRetenidos").ToString)
                                End If
                                ListadoPagos = ds.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados")
                                If CBool(ListadoPagos.ToString) Then
                                    Imp.TotalImpuestosTrasladados = IIf(Impusto("TotalImpuestosTrasladados").ToString = String.Empty, 0, Impusto("TotalImpuestosTrasladados").ToString)
                                End If

                                Imp.OperacionId = operacionId
                                ' Insert4 returns the id that becomes OperacionId for the
                                ' retention and transfer rows of this tax block, so it must run
                                ' before both inner loops.
                                OperacionId_DocRel = ComplementosPagosBAL.Insert4(Imp, Is_eFact_ReceivedCFD)
                                If Not ds Is Nothing AndAlso ds.Tables.Contains("RetencionesPago") AndAlso ds.Tables("RetencionesPago").Rows.Count > 0 Then
                                    ' Retentions are two levels deep. RetencionesPago rows are
                                    ' matched to the tax block by IdImpuestos, and each match then
                                    ' selects its RetencionPago rows by IdRetencionesPago.
                                    For Each RetencionesPagorow As DataRow In ds.Tables("RetencionesPago").Rows
                                        'Si el ID del pago y el docto corresponden entonces entra a la funcion 
                                        If RetencionesPagorow("IdImpuestos").ToString = Impusto("IdImpuestos").ToString Then

                                            If Not ds Is Nothing AndAlso ds.Tables.Contains("RetencionPago") AndAlso ds.Tables("RetencionPago").Rows.Count > 0 Then
                                                ' A new retention entity is created for each
                                                ' matching RetencionesPago row and refilled for each
                                                ' of its RetencionPago rows.
                                                Dim _Retención As New entity.CLS_Retencion 'Entity de Retenciones
                                                For Each Imp_Rows As DataRow In ds.Tables("RetencionPago").Rows
                                                    'Si el ID del pago y el docto corresponden entonces entra a la funcion 
                                                    If Imp_Rows("IdRetencionesPago").ToString = RetencionesPagorow("IdRetencionesPago").ToString Then
                                                        ListadoPagos = ds.Tables("RetencionPago").Columns.Contains("Impuesto")
                                                        If CBool(ListadoPagos.ToString) Then
                                                            _Retención.Impuesto = Imp_Rows("Impuesto").ToString
                                                        End If
                                                        ListadoPagos = ds.Tables("RetencionPago").Columns.Contains("Importe")
                                                        If CBool(ListadoPagos.ToString) Then
                                                            _Retención.Importe = IIf(Imp_Rows("Importe").ToString = String.Empty, 0, Imp_Rows("Importe").ToString)
                                                        End If
                                                        ' The retention is linked to the tax block id from
                                                        ' Insert4. The RetencionesPago level in between is
                                                        ' only used for matching and gets no insert of its
                                                        ' own.
                                                        _Retención.OperacionId = OperacionId_DocRel
                                                        ComplementosPagosBAL.Insert5(_Retención, Is_eFact_ReceivedCFD)
                                                    End If
                                                Next

                                            End If
                                        End If
                                    Next
                                End If
                                If Not ds Is Nothing AndAlso ds.Tables.Contains("TrasladosPago") AndAlso ds.Tables("TrasladosPago").Rows.Count > 0 Then
                                    ' Transfers follow the same two-level match as retentions:
                                    ' TrasladosPago by IdImpuestos, then TrasladoPago by
                                    ' IdTrasladosPago.
                                    For Each TrasladosPagorow As DataRow In ds.Tables("TrasladosPago").Rows
                                        'Si el ID del pago y el docto corresponden entonces entra a la funcion 
                                        If TrasladosPagorow("IdImpuestos").ToString = Impusto("IdImpuestos").ToString Then
                                            'Validacion para traslados 
                                            If Not ds Is Nothing AndAlso ds.Tables.Contains("TrasladoPago") AndAlso ds.Tables("TrasladoPago").Rows.Count > 0 Then
                                                Dim _Traslado As New Entity.CLS_Traslado
                                                For Each Tras_Rows As DataRow In ds.Tables("TrasladoPago").Rows
                                                    'Si el ID del pago y el docto corresponden entonces entra a la funcion 
                                                    If Tras_Rows("IdTrasladosPago").ToString = TrasladosPagorow("IdTrasladosPago").ToString Then
                                                        ListadoPagos = ds.Tables("TrasladoPago").Columns.Contains("Impuesto")
                                                        If CBool(ListadoPagos.ToString) Then
                                                            _Traslado.Impuesto = Tras_Rows("Impuesto").ToString
                                                        End If
                                                        ListadoPagos = ds.Tables("TrasladoPago").Columns.Contains("TipoFactor")
                                                        If CBool(ListadoPagos.ToString) Then
                                                            _Traslado.TipoFactor = Tras_Rows("TipoFactor").ToString
                                                        End If
                                                        ListadoPagos = ds.Tables("TrasladoPago").Columns.Contains("TasaOCuota")
                                                        If CBool(ListadoPagos.ToString) Then
                                                            ' An empty TasaOCuota or Importe is stored as 0
                                                            ' rather than an empty string.
                                                            _Traslado.TasaOCuota = IIf(Tras_Rows("TasaOCuota").ToString = String.Empty, 0, Tras_Rows("TasaOCuota").ToString)
                                                        End If
                                                        ListadoPagos = ds.Tables("TrasladoPago").Columns.Contains("Importe")
                                                        If CBool(ListadoPagos.ToString) Then
                                                            _Traslado.Importe = IIf(Tras_Rows("Importe").ToString = String.Empty, 0, Tras_Rows("Importe").ToString)
                                                        End If
                                                        _Traslado.OperacionId = OperacionId_DocRel
                                                        ' Insert6 receives the same _Traslado object for
                                                        ' every matching row of one TrasladosPago group,
                                                        ' refilled each time and linked to the Insert4 id.
                                                        ComplementosPagosBAL.Insert6(_Traslado, Is_eFact_ReceivedCFD)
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
            ' Nothing is returned in every case, including when the XML has no Pago table and no
            ' insert is made.
            Return Nothing

        End Function

        ''' <summary>
        ''' Fills the passed row in place and returns that same row; tipo is used only for the
        ''' payroll key. cfd must have at least one concept, because the concept text is read from
        ''' Conceptos(0).
        ''' </summary>
        Private Function SavePagos_Recibo(ByVal cfd As EntityObjects.cfdv3_3.Comprobante, ByVal InvoiceEntity As NominaEntity, ByVal Recibo As DataRow, ByVal tipo As String) As DataRow

            ' The combined field is the series text followed by the folio, so Serie "A" and Folio
            ' "123" give "A123".
            Recibo(FieldName.Series_Folios) = cfd.Serie & cfd.Folio
            Recibo(FieldName.Folio) = cfd.Folio
            Recibo(FieldName.Serie) = cfd.Serie
            ' Sucursal is always set to 1, whatever the comprobante holds.
            Recibo(FieldName.Sucursal) = 1
            Recibo(FieldName.Moneda) = cfd.Moneda
            ' A zero exchange rate is stored as DBNull rather than 0; any other value is kept.
            Recibo(FieldName.TipodeCambio) = IIf(cfd.TipoCambio = 0, DBNull.Value, cfd.TipoCambio)
            Recibo(FieldName.NoControl) = System.DBNull.Value
            Recibo(FieldName.MetodoPago) = cfd.MetodoPago
            Recibo(FieldName.CondicionesDePago) = cfd.CondicionesDePago
            Recibo(FieldName.FormaPago) = cfd.FormaPago
            Recibo(FieldName.RFC) = cfd.Receptor.Rfc
            Recibo(FieldName.RazonSocial) = cfd.Receptor.Nombre
            ' Address fields are not taken from the comprobante and are blanked, while NoControl,
            ' Email and IVAImporte get DBNull.
            Recibo(FieldName.Calle) = String.Empty
            Recibo(FieldName.NoExterior) = String.Empty
            Recibo(FieldName.NoInterior) = String.Empty
            Recibo(FieldName.Referencia) = String.Empty
            Recibo(FieldName.Colonia) = String.Empty
            Recibo(FieldName.Localidad) = String.Empty
            Recibo(FieldName.Municipio) = String.Empty
            Recibo(FieldName.Estado) = String.Empty
            Recibo(FieldName.Pais) = String.Empty
            Recibo(FieldName.CodigoPostal) = String.Empty
            Recibo(FieldName.Email) = DBNull.Value
            ' Val parses the value's leading numeric text into a Double. For example, "1500.50"
            ' gives 1500.5, and a value with no readable number gives 0.
            Recibo(FieldName.Subtotal) = Val(cfd.SubTotal)
            Recibo(FieldName.IVAImporte) = DBNull.Value
            Recibo(FieldName.ErrorMessage) = String.Empty

            Recibo(FieldName.Total) = Val(cfd.Total)
            ' Throws if Conceptos is empty. Only the first concept's description is kept, even
            ' when there are several.
            Recibo(FieldName.ConceptoPago) = cfd.Conceptos(0).Descripcion


            ' The employee fields are copied from InvoiceEntity as they are, with no conversion or
            ' checks.
            Recibo(FieldName.RegistroPatronal) = InvoiceEntity.RegistroPatronal
            Recibo(FieldName.NumEmpleado) = InvoiceEntity.NumEmpleado
            Recibo(FieldName.CURP) = InvoiceEntity.Curp
            Recibo(FieldName.TipoRegimen) = InvoiceEntity.TipoRegimen
            Recibo(FieldName.NumSeguridadSocial) = InvoiceEntity.NumSeguridadSocial

            ' SQL Server datetime starts in 1753, so an unset date such as year 1 would not fit.
            ' Dates before 1753 are replaced with the date 1 January 1754.
            Recibo(FieldName.FechaPago) = IIf(InvoiceEntity.FechaPago.Year < 1753, New DateTime(1754, 1, 1), InvoiceEntity.FechaPago)
            Recibo(FieldName.FechaInicialPago) = IIf(InvoiceEntity.FechaInicialPago.Year < 1753, New DateTime(1754, 1, 1), InvoiceEntity.FechaInicialPago)
            Recibo(FieldName.FechaFinalPago) = IIf(InvoiceEntity.FechaFinalPago.Year < 1753, New DateTime(1754, 1, 1), InvoiceEntity.FechaFinalPago)
            Recibo(FieldName.NumDiasPagados) = InvoiceEntity.NumDiasPagados
            Recibo(FieldName.Departamento) = InvoiceEntity.Departamento
            Recibo(FieldName.CLABE) = InvoiceEntity.Clabe
            Recibo(FieldName.Banco) = InvoiceEntity.Banco
            ' The start date gets the same replacement.
            Recibo(FieldName.FechaInicioRelLaboral) = IIf(InvoiceEntity.FechaInicioRelLaboral.Year < 1753, New DateTime(1754, 1, 1), InvoiceEntity.FechaInicioRelLaboral)
            Recibo(FieldName.Antiguedad) = InvoiceEntity.Antiguedad
            Recibo(FieldName.Puesto) = InvoiceEntity.Puesto
            Recibo(FieldName.TipoContrato) = InvoiceEntity.TipoContrato
            Recibo(FieldName.TipoJornada) = InvoiceEntity.TipoJornada
            Recibo(FieldName.PeriodicidadPago) = InvoiceEntity.PeriodicidadPago
            ' Must come after RFC, NumEmpleado and ConceptoPago are written, because it reads them
            ' back from the row with CStr. The dates passed are the entity's own, not the 1754
            ' replacements stored above.
            Recibo(FieldName.ClaveNomina) = CreateClavenomina12(CStr(Recibo(FieldName.RFC)), CStr(Recibo(FieldName.NumEmpleado)), InvoiceEntity.FechaInicialPago, InvoiceEntity.FechaFinalPago, CStr(Recibo(FieldName.ConceptoPago)), tipo)
            Recibo(FieldName.SalarioBaseCotApor) = InvoiceEntity.SalarioBaseCotApoor
            Recibo(FieldName.RiesgoPuesto) = InvoiceEntity.RiesgoPuesto
            Recibo(FieldName.SalarioDiarioIntegrado) = InvoiceEntity.SalarioDiarioIntegrado

            ' The overtime and disability fields are all set to empty strings rather than taken
            ' from InvoiceEntity.
            Recibo(FieldName.DiasHorasExtra) = String.Empty
            Recibo(FieldName.HorasExtra) = String.Empty
            Recibo(FieldName.ImportePagadoHorasExtra) = String.Empty
            Recibo(FieldName.HorasExtra) = String.Empty
            Recibo(FieldName.TipoHorasExtra) = String.Empty

            Recibo(FieldName.DescuentoIncapacidad) = String.Empty
            Recibo(FieldName.DiasIncapacidad) = String.Empty
            Recibo(FieldName.TipoIncapacidad) = String.Empty
            ' The caller gets back the same DataRow it passed in, now filled.
            Return Recibo
        End Function

    End Class
End Namespace
