' Imports one invoice XML file, named by a grid row, into the master, voucher and tax tables, and
' keeps the cancellation status of saved records current. ProcessInvoiceRecord reads the file
' twice: once as cleaned text loaded into a DataSet, and once into a Comprobante object. It then
' takes one of three paths: ordinary payroll receipts, a payment complement, or a plain invoice.
' On success it writes "Proceso Exitoso" and the voucher id into the row, copies both into the log
' item, and hands the file path, rutaarmada and a dd-MM-yyyy date to Movexml.
' UpdateCancellationStatus and the CalculateDiscount overloads are helpers, and the two browse
' handlers fill folder text boxes.
#Region "Imports"

Imports CFDLib.Entities.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Foundation.BusinessLayer
Imports LORVAVEX.MINETRA.Foundation.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms

Imports System.Data.Common
Imports System.IO
Imports System.Xml

#End Region

Partial Public NotInheritable Class InvoiceImportForm

    Inherits eBookGeneralRibbonForm

#Region "Métodos Privados"

    ''' <summary>
    ''' Any exception, including the mapping failures thrown below, propagates to the caller, so a
    ''' failed row stops partway with earlier saves already made. The row must carry FullName, Rfc,
    ''' resultado and gmaestra columns.
    ''' </summary>
    Private Sub ProcessInvoiceRecord(ByVal drv As DataRow, ByVal idgmaestra As Integer, ByVal gmaestraitem As CLS_BitacoraInfo, ByVal rutaarmada As String, ByVal pathXml As String)

        Dim mgm As New CLS_gMaestraBAL
        Dim gmaestraobj As CLS_gMaestraInfo
        Dim cfd3_3 As Comprobante
        Dim gmaestraid As Integer
        Dim gcomprobanteId As Integer

        Dim cid As Integer = 0
        Dim gComprobante As CLS_gComprobanteInfo
        Dim gcomprobanteBal As New CLS_gComprobanteBAL
        Dim retencionesBal As New CLS_gRetencionesBAL
        Dim trasladoBal As New CLS_gTrasladosBAL
        Dim nominabal As New CLS_ReciboBAL
        Dim lnominas As New List(Of Nomina12.NominaEntity)
        Dim listastringsClavesNomina As New List(Of String)


        Dim totalPercepcionNomina As Decimal = 0
        Dim totaldeduccionesNomina As Decimal = 0
        Dim totalNomina As Decimal = 0

        Dim ioXml As New CLS_IoXMLBAL
        Dim comprobanteInfo As New CLS_ComprobanteInfo
        ' Before parsing, " >" becomes ">" and "Folio= " becomes "Folio=". Addenda and complement
        ' nodes are removed only from this text copy, which feeds the DataSet. The Comprobante
        ' object is loaded from the file itself.
        comprobanteInfo.CFDXML = ioXml.ReadTextFile(drv("FullName").ToString.Trim, Nothing).Replace(" >", ">").Replace("Folio= ", "Folio=")
        ioXml.RemoveAddendaNode(comprobanteInfo)
        ioXml.RemoveComplementosNode(comprobanteInfo)

        Dim dset As New DataSet
        ' ReadXml infers one table per element. The resulting DataSet is used only to detect a
        ' payroll receipt and to build the payroll list.
        dset.ReadXml(New StringReader(comprobanteInfo.CFDXML))

        ' ************************************************************************
        ' PRIMERA FASE.
        gmaestraobj = CLS_IoXMLBAL.CreategMaestraObject(drv)

        ' The uuid is kept before any loop, because payroll and payment records overwrite
        ' gmaestraobj.uuid with suffixed values. The ?. operator yields Nothing when mapping
        ' failed, and that case throws just below.
        Dim uuid_comprobante As String = gmaestraobj?.uuid

        cfd3_3 = Comprobante.LoadFromFile(CStr(drv("FullName")))

        If gmaestraobj Is Nothing Then
            Throw New Exception("No fue posible mapear la entidad origen con la entidad destino")
        Else

#Region "Esta Region puede removerse"

            ' CalculateDiscount returns Decimal, which is converted to Double for the master
            ' record. It uses the header discount or, when that is zero, the sum of the concept
            ' discounts.
            gmaestraobj.Descuento = Convert.ToDouble(CalculateDiscount(cfd3_3))

            Dim ioxml33 As New CLS_IoXMLBAL
            ioxml33.SetImpuestoISH(gmaestraobj, cfd3_3)

#End Region

            ' Si el tipo de comprobante es tipo Nómina
            If dset IsNot Nothing AndAlso dset.Tables.Contains("Nomina") AndAlso dset.Tables("Nomina").Rows.Count > 0 Then
                ' Only a first Nomina row with TipoNomina "O" fills lnominas. Any other payroll
                ' type leaves the list empty, so the file falls through to the payment or invoice
                ' branch.
                If dset.Tables("Nomina").Columns.Contains("TipoNomina") AndAlso dset.Tables("Nomina").Rows(0)("TipoNomina").ToString = "O" Then
                    lnominas = nominabal.CreateNomina12Object3_3_List(dset, cfd3_3)
                End If
            End If

            'SEGUNDA FASE.
            If gmaestraobj.Origen = "bancos" Then
                Dim factItem As String = String.Empty
                ' This runs with the list as built above, which may be empty. It receives
                ' listastringsClavesNomina, the same list the payroll loop later indexes by
                ' position.
                Call nominabal.Save3_3_List(CType(drv("FullName"), String), lnominas, cfd3_3, listastringsClavesNomina, factItem, gmaestraobj.uuid)
            End If

            ' COMPONENTES ADICIONALES 
            If Not String.IsNullOrEmpty(drv("Rfc")) Then
                ' The flags go in as an unnamed list, so the order of these Add calls is the only
                ' thing that tells FillAdditionalBooks which checkbox each value came from.
                Dim bools As New List(Of Boolean)
                bools.Add(chkBookMensualidadCp.Checked)
                bools.Add(chkBookTransporte.Checked)
                bools.Add(chkBookTotalCp.Checked)
                bools.Add(chkBookRepCp.Checked)
                bools.Add(chkBookIepsEcrem1.Checked)
                bools.Add(chkBookDyc02.Checked)

                Dim comBal As New CLS_AdditionalComponentsBAL
                Call comBal.FillAdditionalBooks(gmaestraobj.Origen, CType(drv("FullName"), String), bools)
            End If

            ' Each payroll receipt becomes its own master and voucher record. For example,
            ' percepciones 10000, otros pagos 500 and deducciones 2000 give Subtotal 10500,
            ' Descuento 2000 and Total 8500.
            If lnominas IsNot Nothing AndAlso lnominas.Count > 0 Then
                Dim fechaMoverNomina As String = Nothing
                For Each nomina In lnominas
                    totalPercepcionNomina = nomina.TotalPercepciones + nomina.TotalOtrosPagos
                    totaldeduccionesNomina = nomina.TotalDeducciones
                    totalNomina = totalPercepcionNomina - totaldeduccionesNomina
                    If Not String.IsNullOrEmpty(gmaestraobj.ClaveNomina) Then
                        listastringsClavesNomina.Add(gmaestraobj.ClaveNomina)
                    End If

                    nominabal.FillgMaestraObjectWithRecibo12_3_3_List(gmaestraobj, nomina)
                    ' The key is taken by position cid, so the list must hold more than cid
                    ' entries at this point. Otherwise the indexer throws
                    ' ArgumentOutOfRangeException. Entries come from the Add just above and from
                    ' anything Save3_3_List placed in the list.
                    gmaestraobj.ClaveNomina = listastringsClavesNomina(cid)
                    If cid > 0 Then
                        ' The first receipt keeps the plain uuid, and later ones become uuid.1,
                        ' uuid.2 and so on. Because cid advances even when a save fails, the
                        ' suffix follows list position, not the count of saved records.
                        gmaestraobj.uuid = $"{uuid_comprobante}.{cid}"
                    End If

                    gmaestraobj.Subtotal = totalPercepcionNomina
                    gmaestraobj.Total = totalNomina
                    gmaestraobj.Descuento = totaldeduccionesNomina
                    ' A returned id above zero counts as success. A receipt whose save returns
                    ' zero or less gets no voucher, tax or result entries.
                    Dim resultadoNominaId = mgm.Save(gmaestraobj, CType(drv("FullName"), String), Nothing)

                    If resultadoNominaId > 0 Then
                        ' Se procede a guardar la factura  o transacción. 
                        drv("resultado") = "gmaestra"

                        ' Uses the master id just returned, so the voucher links to this receipt's
                        ' master row rather than to one from a previous iteration.
                        gComprobante = CLS_IoXMLBAL.CreategComprobanteObject(drv, resultadoNominaId, pathXml, ultimaCpta)

                        If gComprobante Is Nothing Then
                            Throw New Exception("No fue posible mapear la entidad origen con la entidad destino")
                        Else

                            If cid > 0 Then
                                gComprobante.UUID = $"{uuid_comprobante}.{cid}"
                            End If

                            gComprobante.Subtotal = totalPercepcionNomina
                            gComprobante.Total = totalNomina
                            gComprobante.Descuento = totaldeduccionesNomina

                            gcomprobanteId = gcomprobanteBal.Save(gComprobante)

                        End If

                        ' The document-level retentions and transfers are saved again for every
                        ' receipt, each time under that receipt's master id. Three receipts
                        ' therefore store three copies.
                        If cfd3_3.Impuestos.Retenciones.Count > 0 Then
                            Dim retencioneslist As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(drv, resultadoNominaId, pathXml)
                            For Each reobj As CLS_gRetencionesInfo In retencioneslist
                                retencionesBal.Save(reobj)
                            Next
                        End If

                        If cfd3_3.Impuestos.Traslados.Count > 0 Then
                            Dim trasladoslist As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(drv, resultadoNominaId, pathXml)
                            For Each reobj As CLS_gTrasladosInfo In trasladoslist
                                trasladoBal.Save(reobj)
                            Next
                        End If

                        If cfd3_3.TipoDeComprobante = c_TipoDeComprobante.P Then
                            ' This check tests the document type inside the payroll branch,
                            ' independently of the payment branch below, which runs only when no
                            ' payroll receipts exist.
                            Call nominabal.Save3_3Pagos(CType(drv("FullName"), String), resultadoNominaId, mgm.ConnectionString, True)

                        End If

                        ' Actualizamos el maestra de la tabla de bitacora
                        Call nominabal.ActualizarComprobanteIdXUUID(gmaestraobj.ClaveNomina, gmaestraobj.uuid)

                        drv("resultado") = "Proceso Exitoso"
                        ' The log item gets the voucher id, not the master id. It is overwritten
                        ' by each successful receipt, so the last one wins.
                        gmaestraitem.IdgMaestra = gcomprobanteId
                        drv("gmaestra") = gcomprobanteId
                        gmaestraitem.Message = drv("resultado")
                        ' The file is moved once, after the last receipt, if any receipt saves
                        ' successfully. The date, formatted dd-MM-yyyy, picks the target folder.
                        If fechaMoverNomina Is Nothing Then fechaMoverNomina = gComprobante.InvoiceDate.ToString("dd-MM-yyyy")
                    End If
                    cid += 1
                    ' The ID is cleared because the same gmaestraobj is reused, so the next
                    ' receipt's save does not carry the previous record's id.
                    gmaestraobj.ID = 0
                Next
                ' When no receipt saved, the date stays Nothing, the row's result columns are not
                ' set to success, and Movexml is not called.
                If fechaMoverNomina IsNot Nothing Then CLS_IoXMLBAL.Movexml(CType(drv("FullName"), String), rutaarmada, fechaMoverNomina)
            ElseIf cfd3_3.TipoDeComprobante = c_TipoDeComprobante.P Then
                Dim mComplementosPagosBal As New CLS_ComplementosPagosBAL
                ' Reached only for a payment-type document with no payroll receipts. Each CLS_Pago
                ' read from the file becomes its own master and voucher pair.
                Dim mListPagosReceived As List(Of CLS_Pago) = mComplementosPagosBal.GetListPagosFromXML(CType(drv("FullName"), String), True)

                If mListPagosReceived IsNot Nothing Then
                    Dim comprobanteId As Integer = 0
                    Dim cptaEx As Integer = 0
                    ' The suffix works as in payroll: the first payment keeps the plain uuid, and
                    ' the second becomes uuid.1. Here, though, cptaEx advances for every payment
                    ' regardless of save results.
                    Dim uuidRealPago As String = gmaestraobj.uuid
                    Dim gComprobantePago As CLS_gComprobanteInfo
                    For Each mPago As CLS_Pago In mListPagosReceived

                        ' ID, payment date, amount and validity are reset on the shared object so
                        ' each payment's master record reflects only that payment.
                        gmaestraobj.ID = 0
                        gmaestraobj.FechaPago = mPago.FechaPago
                        gmaestraobj.MontoPago = mPago.Monto
                        gmaestraobj.IsValid = True

                        If cptaEx > 0 Then
                            gmaestraobj.uuid = String.Format("{0}.{1}", uuidRealPago, cptaEx.ToString())
                        End If

                        'COMPROBANTE PAGO
                        comprobanteId = mgm.Save(gmaestraobj, CType(drv("FullName"), String), Nothing)
                        ' Unlike the other branches, the saved id is not checked before the
                        ' voucher is built, and the voucher is not checked for Nothing before its
                        ' UUID is set.
                        gComprobantePago = CLS_IoXMLBAL.CreategComprobanteObject(drv, comprobanteId, pathXml, ultimaCpta)
                        If cptaEx > 0 Then
                            gComprobantePago.UUID = String.Format("{0}.{1}", uuidRealPago, cptaEx.ToString())
                        End If
                        gcomprobanteBal.Save(gComprobantePago)

                        'PAGOS XML
                        mPago.OperacionId = comprobanteId
                        ' The inserts form a chain. Insert2 returns the id that related documents
                        ' and taxes point to, and each Insert4 returns the id its retentions and
                        ' transfers point to. A parent must be inserted before its children.
                        Dim docid As Integer = mComplementosPagosBal.Insert2(mPago, mgm.ConnectionString)
                        For Each doctoRelacionado As CLS_DoctoRelacionado In mPago.Documentos
                            doctoRelacionado.OperacionId = docid

                            'DOCUMENTOS RELACIONADOS
                            mComplementosPagosBal.Insert3(doctoRelacionado, mgm.ConnectionString)

                        Next

                        'IMPUESTOS
                        For Each impuesto As CLS_Impuestos In mPago.Impuestos
                            impuesto.OperacionId = docid
                            Dim impuestoId As Integer = mComplementosPagosBal.Insert4(impuesto, mgm.ConnectionString)

                            'RETENCIONES
                            For Each retencion As CLS_Retencion In impuesto.Retenciones
                                retencion.OperacionId = impuestoId
                                mComplementosPagosBal.Insert5(retencion, mgm.ConnectionString)
                            Next

                            'TRASLADOS
                            For Each traslado As CLS_Traslado In impuesto.Traslados
                                traslado.OperacionId = impuestoId
                                mComplementosPagosBal.Insert6(traslado, mgm.ConnectionString)
                            Next
                        Next

                        cptaEx += 1
                    Next

                    ' The id reported back belongs to the last payment's record. When no payment
                    ' list is returned, no result is written to the row.
                    drv("resultado") = "Proceso Exitoso"
                    gmaestraitem.IdgMaestra = comprobanteId
                    drv("gmaestra") = comprobanteId
                    gmaestraitem.Message = drv("resultado")
                    ' An empty payment list still reports success with id 0 and no Movexml call.
                    ' Otherwise the date comes from the last payment's voucher.
                    If comprobanteId > 0 Then CLS_IoXMLBAL.Movexml(CType(drv("FullName"), String), rutaarmada, gComprobantePago.InvoiceDate.ToString("dd-MM-yyyy"))

                    Exit Sub
                End If

            Else

                'Esta es la factura
                'Segunda Etapa

                gmaestraobj.LugarExpedicion = cfd3_3.LugarExpedicion
                ' The invoice path sets the place of issue from the Comprobante object and blanks
                ' UsoCFDI before the master save.
                gmaestraobj.UsoCFDI = ""

                gmaestraid = mgm.Save(gmaestraobj, CType(drv("FullName"), String), Nothing)

                ' When the master save returns zero or less, nothing is written to the row and
                ' Movexml is not called for this file.
                If gmaestraid > 0 Then
                    ' Se procede a guardar la factura  o transacción. 
                    drv("resultado") = "gmaestra"

                    Dim gcomprobanteFactura As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(drv, gmaestraid, pathXml, ultimaCpta)

                    If gcomprobanteFactura Is Nothing Then
                        Throw New Exception("No fue posible mapear la entidad origen con la entidad destino")
                    Else

                        gcomprobanteId = gcomprobanteBal.Save(gcomprobanteFactura)

                        Dim item As New CLS_ImpuestoProducto_BAL
                        ' Per-product tax lines are built from the saved voucher id and voucher
                        ' object, then stored in one SaveList call.
                        Dim gImpuestos As List(Of CLS_ImpuestoProducto_Info) = item.GetImpuestos(gcomprobanteId, gcomprobanteFactura)
                        item.SaveList(gImpuestos)

                    End If

                    ' Retenciones Locales de Comprobante en XML 3.3
                    Dim rLocalesList As List(Of CLS_gRetencionesInfo) = ioXml.GetRetencionesLocales33(gmaestraid, cfd3_3)

                    If cfd3_3.Impuestos.Retenciones.Count > 0 OrElse rLocalesList.Count > 0 Then
                        Dim retencioneslist As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(drv, gmaestraid, pathXml)
                        retencioneslist.AddRange(rLocalesList)

                        For Each reobj As CLS_gRetencionesInfo In retencioneslist
                            retencionesBal.Save(reobj)
                        Next
                    End If

                    ' Traslados Locales de Comprobante en XML 3.3
                    Dim trasladoLocalesList As List(Of CLS_gTrasladosInfo) = ioXml.GetTrasladosLocales33(gmaestraid, cfd3_3)

                    ' Transfers follow the same rule as retentions: the federal list from the row
                    ' plus any local transfers, saved only when either source is non-empty.
                    If cfd3_3.Impuestos.Traslados.Count > 0 OrElse trasladoLocalesList.Count > 0 Then

                        Dim trasladoslist As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(drv, gmaestraid, pathXml)

                        If trasladoLocalesList IsNot Nothing AndAlso trasladoLocalesList.Count > 0 Then
                            trasladoslist.AddRange(trasladoLocalesList)
                        End If

                        For Each reobj As CLS_gTrasladosInfo In trasladoslist
                            trasladoBal.Save(reobj)
                        Next
                    End If


                    ' COMERCIO 3.3
                    If ForeignTradeInfos IsNot Nothing AndAlso ForeignTradeInfos.Count > 0 Then '3.3


                        Dim comercioBal33 As New CLS_gComercioExteriorBAL

                        ForeignTradeInfos.Item(0).OperacionId = gmaestraid

                        comercioBal33.DeleteComercioExterior("gComercioExterior", gmaestraid)
                        Dim comercioid As Integer = comercioBal33.Save_ComercioExterior(ForeignTradeInfos.Item(0), gmaestraid)

                        If comercioid > 0 Then

                            If ForeignTradeInfos.Item(0).Mercancias.Count > 0 Then
                                comercioBal33.DeleteComercioExterior("gMercancia", comercioid)

                                For Each itm As CLS_Mercancia In ForeignTradeInfos.Item(0).Mercancias

                                    itm.OperacionId = comercioid
                                    Dim comercioMercanciaId As Integer = comercioBal33.Save_Mercancia(itm, comercioid)

                                    If comercioMercanciaId > 0 Then
                                        ' Eliminar la Descripcion Especifica
                                        If itm.DescripcionesEspecificas.Count > 0 Then
                                            comercioBal33.DeleteComercioExterior("gDescripcionEspecifica", comercioMercanciaId)

                                            For Each itemDetalle As CLS_DescripcionEspecifica In itm.DescripcionesEspecificas
                                                itemDetalle.OperacionId = comercioMercanciaId
                                                Call comercioBal33.Save_DescripcionEspecifica(itemDetalle, comercioMercanciaId)
                                            Next

                                        End If
                                    End If

                                Next itm

                            End If

                        End If

                    End If ' 3.3


                    ' The log item and row receive the voucher id. The date for Movexml comes from
                    ' the voucher built above, formatted dd-MM-yyyy.
                    drv("resultado") = "Proceso Exitoso"
                    gmaestraitem.IdgMaestra = gcomprobanteId
                    drv("gmaestra") = gcomprobanteId
                    gmaestraitem.Message = drv("resultado")
                    CLS_IoXMLBAL.Movexml(CType(drv("FullName"), String), rutaarmada, gcomprobanteFactura.InvoiceDate.ToString("dd-MM-yyyy"))
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Only an OK result with a non-empty path overwrites the box text. Any exception is shown with
    ''' its stack trace in an information box rather than propagated.
    ''' </summary>
    Private Sub OnBrowseFolderClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Try
            If brdBrowserDirectory.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(brdBrowserDirectory.SelectedPath) Then
                DirectCast(sender, DevExpress.XtraEditors.ButtonEdit).Text = brdBrowserDirectory.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & Environment.NewLine & ex.StackTrace, "Error...", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Same behaviour as OnBrowseFolderClick, sharing the same brdBrowserDirectory dialog.
    ''' </summary>
    Private Sub OnBrowseFolderAltClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Try
            If brdBrowserDirectory.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(brdBrowserDirectory.SelectedPath) Then
                DirectCast(sender, DevExpress.XtraEditors.ButtonEdit).Text = brdBrowserDirectory.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & Environment.NewLine & ex.StackTrace, "Error...", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the master record from the row, queries EstatusAnteSAT with both RFCs, the document
    ''' total and the uuid, and updates the record only for the two recognised statuses. A missing
    ''' company, or one with Id 0, throws before any work is done.
    ''' </summary>
    Private Sub UpdateCancellationStatus(ByVal drv As DataRow)

        Dim gmaestraobj As CLS_gMaestraInfo
        Dim estatus As String
        Dim vigente As Boolean
        Dim comprobanteInfo As CLS_ComprobanteInfo

        Dim compania As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
        If compania Is Nothing OrElse compania.Id = 0 Then
            Throw New Exception("<ERROR_COMPANIA>")
        End If

        gmaestraobj = CLS_IoXMLBAL.CreategMaestraObject(drv)

        If gmaestraobj IsNot Nothing Then
            ' The record id comes from the row's gmaestra column, which must hold a value CInt can
            ' convert.
            gmaestraobj.ID = CInt(drv("gmaestra"))
            vigente = True
            Dim encontrado As Boolean = False

            Dim xdoc As New XmlDocument
            Dim dset As New DataSet
            ' LoadXml throws on malformed XML, so a bad stored document fails here, before any
            ' status query.
            xdoc.LoadXml(gmaestraobj.XML)

            Dim ioXml As New CLS_IoXMLBAL
            comprobanteInfo = New CLS_ComprobanteInfo
            comprobanteInfo.CFDXML = gmaestraobj.XML
            ioXml.RemoveAddendaNode(comprobanteInfo)
            ioXml.RemoveComplementosNode(comprobanteInfo)
            dset.ReadXml(New StringReader(comprobanteInfo.CFDXML))

            ' The total is read from the first table of the DataSet, which holds the root
            ' element's attributes. The column must exist there, and its text must convert with
            ' CDec.
            Dim total As Decimal = CDec(dset.Tables(0).Rows(0)("<COLUMNA_TOTAL>").ToString)
            Dim comprobanteBal As New CLS_ComprobanteBAL
            Dim mgm As New CLS_gMaestraBAL

            estatus = comprobanteBal.EstatusAnteSAT(gmaestraobj.RFCEmisor, gmaestraobj.RFCReceptor, Convert.ToDouble(total), gmaestraobj.uuid)

            ' Any other status leaves encontrado False, so the record is not updated and its
            ' previous state stays as it was.
            If estatus = "<ESTATUS_VIGENTE>" Or estatus = "<ESTATUS_CANCELADO>" Then
                encontrado = True
                If estatus = "<ESTATUS_VIGENTE>" Then
                    vigente = True
                End If
                If estatus = "<ESTATUS_CANCELADO>" Then
                    vigente = False
                End If
            End If

            If encontrado Then
                If Not vigente Then
                    gmaestraobj.Cancelado = True
                    gmaestraobj.Informacion = "<INFO_CANCELADO>"
                    gmaestraobj.IsValid = True
                Else
                    gmaestraobj.Cancelado = False
                    gmaestraobj.Informacion = "<INFO_VIGENTE>"
                    gmaestraobj.IsValid = True
                End If

                ' Both recognised statuses set IsValid True. Only Cancelado and Informacion differ
                ' before the update call.
                Call mgm.ActualizarFechaCambioEstatus(gmaestraobj)
            End If

            ' Lets the form process pending window messages before returning.
            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' The header Descuento is used when non-zero. Otherwise the positive concept discounts are
    ''' summed. For example, a header of 0 and concepts of 10.5, 0 and 4.5 give 15. The arithmetic
    ''' is done in Double and converted back to Decimal.
    ''' </summary>
    Private Function CalculateDiscount(ByVal cfd As Comprobante) As Decimal

        Dim descuento As Double = Convert.ToDouble(cfd.Descuento)

        If descuento = 0 Then
            For i As Integer = 0 To cfd.Conceptos.Count - 1
                descuento += If(cfd.Conceptos(i).Descuento > 0, Convert.ToDouble(cfd.Conceptos(i).Descuento), 0)
            Next
        End If

        Return CDec(descuento)

    End Function

    ''' <summary>
    ''' The older-format overload returns only the header discount, with no fallback to concept
    ''' discounts.
    ''' </summary>
    Private Function CalculateDiscount(ByVal cfd As cfdv3_2.Comprobante) As Decimal

        Dim descuento As Double = Convert.ToDouble(cfd.descuento)

        Return CDec(descuento)

    End Function

#End Region

#Region "ComercioExterior"


#End Region

End Class
