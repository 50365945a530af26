' Imports a CFDI 3.3 XML file named in a grid row into the master, comprobante, tax and complement
' tables, and also handles the shared folder-browse buttons of the form. ImportCfdiXml reads the
' XML twice: once as altered text parsed into a DataSet to detect a Nómina 1.2 complement, and
' once as a typed Comprobante for taxes and document type. The master object built from the row is
' then saved down one of three paths: one record per payroll receipt, one record per payment of a
' payment complement, or a single invoice with its taxes and foreign-trade data. After a
' successful save, each path writes the status and master ID back into the DataRow and into
' resultValues.
Imports System.IO
Imports CFDLib.Entities.Complementos.Nomina12
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.GLOBAL.CONFIG
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Partial Public Class AutoImportForm
    Inherits eBookGeneralRibbonForm

#Region " CFDI V3.3"

    ''' <summary>
    ''' Any exception, including the one raised when no master object can be built from the row, is
    ''' caught at the end and rethrown with its message inserted into EXCEPCION_AL_PROCESAR_2. Work
    ''' saved before the failure stays saved, because nothing here undoes earlier saves.
    ''' </summary>
    Private Sub ImportCfdiXml(dr As DataRow, index As Integer, resultValues As CLS_BitacoraInfo, obj As String, pk As String)
        Try
            Dim bm As New CLS_gMaestraBAL
            ' Every business-layer object gets the same SystemConnectionString, so all saves in
            ' one import go to the same database.
            bm.ConnectionString = SystemConnectionString
            Dim bg As New CLS_gComprobanteBAL
            bg.ConnectionString = SystemConnectionString
            Dim bt As New CLS_gTrasladosBAL
            bt.ConnectionString = SystemConnectionString
            Dim br As New CLS_gRetencionesBAL
            br.ConnectionString = SystemConnectionString
            Dim brecibo As New CLS_ReciboBAL
            brecibo.ConnectionString = SystemConnectionString

            Dim l_Nominas12 As New List(Of NominaEntity)
            Dim ListDetallesTipoUSO As New List(Of String)
            ' Counter numbers the payroll receipts of one file. Receipt 0 keeps the original UUID,
            ' and each later one gets a suffixed copy.
            Dim Counter As Integer = 0
            Dim TotalPercepciones As Decimal = 0
            Dim TotalPagos As Decimal = 0
            Dim TotalDeducciones As Decimal = 0

            Dim bIoXml As New CLS_IoXMLBAL()
            bIoXml.ConnectionString = SystemConnectionString

            Dim OComprobante33G As New CLS_ComprobanteInfo
            ' The file path comes from CAMPO_PDF_XML. The text has the equals sign after the cfdi
            ' and ComercioExterior11 namespace prefixes dropped (the latter also renamed), and
            ' addenda and complementos nodes removed, before DataSet parsing. The typed
            ' Comprobante below reads the unaltered file instead.
            OComprobante33G.CFDXML = bIoXml.ReadTextFile(dr(CAMPO_PDF_XML).ToString().Trim(), Nothing).Replace("xmlns:cfdi=", "xmlns:cfdi").Replace("xmlns:ComercioExterior11=", "xmlns:ComercioExterior")
            bIoXml.RemoveAddendaNode(OComprobante33G)
            bIoXml.RemoveComplementosNode(OComprobante33G)
            Dim SRComprobante33 As New StringReader(OComprobante33G.CFDXML)
            Dim DsComprobante33 As New DataSet
            DsComprobante33.ReadXml(SRComprobante33)
            Dim ogMaestra As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(dr, SystemConnectionString)
            ' The UUID is captured before the payroll loop starts suffixing ogMaestra.uuid, so
            ' every suffix is built on the original value.
            Dim uuid As String = If(ogMaestra Is Nothing, String.Empty, ogMaestra.uuid)

            Dim Comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(CType(dr(CAMPO_PDF_XML), String))
            If Not ogMaestra Is Nothing Then
                ' For payroll files this discount is later overwritten per receipt with that
                ' receipt's total deductions.
                ogMaestra.Descuento = Convert.ToDouble(Me.GetDiscount(Comprobante))
                bIoXml.SetImpuestoISH(ogMaestra, Comprobante)
                ' Nómina 1.2 is detected only when the NOMINA table exists, has a row and a TIPO
                ' column, and the first row's TIPO equals TipoComplemento.Nomina12. Otherwise
                ' l_Nominas12 stays an empty list and control falls through to the payment or
                ' invoice branches.
                If Not DsComprobante33 Is Nothing AndAlso
                   DsComprobante33.Tables.Contains(Elementos.NOMINA) AndAlso
                   DsComprobante33.Tables(Elementos.NOMINA).Rows.Count > 0 AndAlso
                   DsComprobante33.Tables(Elementos.NOMINA).Columns.Contains(Atributos.TIPO) AndAlso
                   DsComprobante33.Tables(Elementos.NOMINA).Rows(0)(Atributos.TIPO).ToString() = TipoComplemento.Nomina12 Then
                    l_Nominas12 = brecibo.CreateNomina12Object3_3_List(DsComprobante33, Comprobante)
                End If
                'Nomina12: BORRAR COMPROBANTES EXISTENTES Y VOLVERLOS A CREAR PARA EL OBTENER LOS DATOS ACTUALIZADOS
                If ogMaestra.Origen = TiposCFD.CFDI Then
                    Dim msgError As String = String.Empty
                    ' ListDetallesTipoUSO is handed to Save3_3_List here and read by position in
                    ' the payroll loop below.
                    brecibo.Save3_3_List(CType(dr(CAMPO_PDF_XML), String), l_Nominas12, Comprobante, ListDetallesTipoUSO, msgError, ogMaestra.uuid)
                End If

                ' Additional books are filled only when the row carries a BooksID.
                If Not String.IsNullOrEmpty(CStr(dr(CAMPO_BOOKSID))) Then
                    Dim includeAddenda As New List(Of Boolean)
                    ' The six checkbox flags go in as a positional list, so reordering these Add
                    ' calls changes which checkbox lands at which position.
                    includeAddenda.Add(jaboletos.Checked)
                    includeAddenda.Add(jatraslado.Checked)
                    includeAddenda.Add(jaComercio.Checked)
                    includeAddenda.Add(jahotel.Checked)
                    includeAddenda.Add(jaavianca.Checked)
                    includeAddenda.Add(japagoinversion.Checked)
                    Dim bsevices As New BusinessLayer.CLS_AdditionalComponentsBAL
                    bsevices.ConnectionString = SystemConnectionString
                    bsevices.FillAdditionalBooks(ogMaestra.Origen, CType(dr(CAMPO_PDF_XML), String), includeAddenda)
                End If

                If l_Nominas12 IsNot Nothing AndAlso l_Nominas12.Count > 0 Then
                    For Each Nomina12 As NominaEntity In l_Nominas12
                        ' Per receipt, subtotal is perceptions plus other payments, and total is
                        ' that minus deductions. Example: perceptions 10000, other payments 500
                        ' and deductions 1500 give subtotal 10500, total 9000 and discount 1500.
                        TotalPercepciones = Nomina12.TotalPercepciones + Nomina12.TotalOtrosPagos
                        TotalPagos = TotalPercepciones - Nomina12.TotalDeducciones
                        TotalDeducciones = Nomina12.TotalDeducciones
                        If Not String.IsNullOrEmpty(ogMaestra.ClaveNomina) Then
                            ListDetallesTipoUSO.Add(ogMaestra.ClaveNomina)
                        End If
                        brecibo.FillgMaestraObjectWithRecibo12_3_3_List(ogMaestra, Nomina12)
                        ' The key for receipt n is the entry at index Counter. The list therefore
                        ' must hold at least Counter+1 entries by now, or indexing throws and the
                        ' whole import is rewrapped as an error.
                        ogMaestra.ClaveNomina = ListDetallesTipoUSO(Counter)
                        If Counter > 0 Then
                            ' Example: with uuid "ABC", the second receipt gets "ABC$_1" and the
                            ' third "ABC$_2". This keeps the master UUIDs of one file distinct.
                            ogMaestra.uuid = $"{uuid}$_{Counter}"
                        End If
                        ogMaestra.Subtotal = CType(TotalPercepciones, Double)
                        ogMaestra.Total = CType(TotalPagos, Double)
                        ogMaestra.Descuento = CType(TotalDeducciones, Double)
                        ' A non-positive ID skips every dependent save for this receipt, but
                        ' Counter still advances.
                        Dim gMaestraID As Integer = bm.Save(ogMaestra, CStr(dr(CAMPO_PDF_XML)), Nothing)
                        If gMaestraID > 0 Then
                            dr(Constantes.CampoBook.CAMPO_ESTADO) = TextosSkin.GUARDANDO_DATOS
                            Dim ogComprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(dr, gMaestraID, Campos.VERSION33, SystemConnectionString)
                            If ogComprobante Is Nothing Then Throw New Exception(ExceptionsSkin.EXCEPCION_AL_PROCESAR)
                            If Counter > 0 Then
                                ' The comprobante UUID gets the same suffix as the master, so the
                                ' two rows match by UUID.
                                ogComprobante.UUID = $"{uuid}$_{Counter}"
                            End If
                            ogComprobante.Subtotal = CType(TotalPercepciones, Double)
                            ogComprobante.Total = CType(TotalPagos, Double)
                            ogComprobante.Descuento = CType(TotalDeducciones, Double)
                            bg.Save(ogComprobante)

                            ' Retentions and transfers come from the row at document level. Each
                            ' receipt saves the same set again under its own gMaestraID.
                            If Comprobante.Impuestos.Retenciones.Count > 0 Then
                                Dim _Retenciones As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(dr, gMaestraID, Campos.VERSION33)
                                For Each Retencion As CLS_gRetencionesInfo In _Retenciones
                                    br.Save(Retencion)
                                Next
                            End If

                            If Comprobante.Impuestos.Traslados.Count > 0 Then
                                Dim _Traslados As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(dr, gMaestraID, Campos.VERSION33)
                                For Each Traslado As CLS_gTrasladosInfo In _Traslados
                                    bt.Save(Traslado)
                                Next
                            End If

                            If Comprobante.TipoDeComprobante = c_TipoDeComprobante.P Then
                                ' Payment-type payroll files also store their payments through
                                ' Save3_3Pagos, linked to this receipt's master ID.
                                brecibo.Save3_3Pagos(CType(dr(CAMPO_PDF_XML), String), gMaestraID, bm.ConnectionString, True)
                            End If
                            ' Runs after the comprobante and taxes are saved, using the key and
                            ' the possibly suffixed UUID of this receipt.
                            brecibo.ActualizarComprobanteIdXUUID(ogMaestra.ClaveNomina, ogMaestra.uuid)
                            dr(Constantes.CampoBook.CAMPO_ESTADO) = TextosSkin.DATOS_GUARDADOS
                            resultValues.IdgMaestra = gMaestraID
                            dr(Constantes.CampoBook.CAMPO_GMAESTRA_ID) = gMaestraID
                            resultValues.Message = CType(dr(CAMPO_ESTADO), String)
                        End If
                        Counter += 1
                        ' The ID is cleared after each receipt so the next bm.Save receives the
                        ' shared object without this iteration's ID.
                        ogMaestra.ID = 0
                    Next
                ElseIf Comprobante.TipoDeComprobante = c_TipoDeComprobante.P Then 'Complemento Pagos
                    ' This branch is reached only when no payroll receipts were produced and the
                    ' document type is P (payment).
                    Dim BComplementosPagos As New BusinessLayer.CLS_ComplementosPagosBAL With {.ConnectionString = SystemConnectionString}
                    Dim ListaPagos As List(Of CLS_Pago) = BComplementosPagos.GetListPagosFromXML(CType(dr(CAMPO_PDF_XML), String), True)
                    If ListaPagos IsNot Nothing Then
                        Dim pagoMaestraID As Integer = 0
                        Dim ReferenciaCounterPagos As Integer = 0
                        ' The unsuffixed UUID is kept because ogMaestra.uuid is overwritten on
                        ' every later payment.
                        Dim originalUUID As String = ogMaestra.uuid
                        For Each ogPago As CLS_Pago In ListaPagos
                            'Guardar maestra del uuid
                            ogMaestra.ID = 0
                            ogMaestra.FechaPago = Convert.ToDateTime(ogPago.FechaPago)
                            ogMaestra.MontoPago = Convert.ToDecimal(ogPago.Monto)
                            ogMaestra.IsValid = True
                            If ReferenciaCounterPagos > 0 Then
                                ogMaestra.uuid = String.Format("{0}$_{1}", originalUUID, ReferenciaCounterPagos.ToString())
                            End If
                            ' Unlike the other branches, the returned ID is not checked before the
                            ' comprobante and complement rows are written with it.
                            pagoMaestraID = bm.Save(ogMaestra, CStr(dr(CAMPO_PDF_XML)), Nothing)
                            Dim ogComprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(dr,
                                                                                                              pagoMaestraID,
                                                                                                              Campos.VERSION33,
                                                                                                              String.Empty)
                            If ReferenciaCounterPagos > 0 Then
                                ogComprobante.UUID = String.Format("{0}$_{1}", originalUUID, ReferenciaCounterPagos.ToString())
                            End If
                            bg.Save(ogComprobante)

                            'Complemento pagos
                            ogPago.OperacionId = pagoMaestraID
                            Dim pagoID As Integer = BComplementosPagos.Insert2(ogPago, bm.ConnectionString)

                            For Each ogDoctoRel As CLS_DoctoRelacionado In ogPago.Documentos
                                ogDoctoRel.OperacionId = pagoID
                                BComplementosPagos.Insert3(ogDoctoRel, bm.ConnectionString)
                            Next

                            For Each ogPagoImpuesto As CLS_Impuestos In ogPago.Impuestos
                                ogPagoImpuesto.OperacionId = pagoID
                                Dim impuestoID As Integer = BComplementosPagos.Insert4(ogPagoImpuesto, bm.ConnectionString)
                                For Each ogPagoRetencion As CLS_Retencion In ogPagoImpuesto.Retenciones
                                    ogPagoRetencion.OperacionId = impuestoID
                                    BComplementosPagos.Insert5(ogPagoRetencion, bm.ConnectionString)
                                Next
                                For Each ogPagoTraslado As CLS_Traslado In ogPagoImpuesto.Traslados
                                    ogPagoTraslado.OperacionId = impuestoID
                                    BComplementosPagos.Insert6(ogPagoTraslado, bm.ConnectionString)
                                Next

                            Next
                            ReferenciaCounterPagos += 1
                        Next
                        ' With several payments, the row and resultValues keep only the last
                        ' payment's master ID. If ListaPagos is Nothing, none of these are
                        ' updated.
                        dr(Constantes.CampoBook.CAMPO_ESTADO) = TextosSkin.DATOS_GUARDADOS
                        resultValues.IdgMaestra = pagoMaestraID
                        dr(Constantes.CampoBook.CAMPO_GMAESTRA_ID) = pagoMaestraID
                        resultValues.Message = CType(dr(CAMPO_ESTADO), String)
                    End If
                Else
                    ' The default branch stores a single invoice. Its issuing place is copied from
                    ' the typed Comprobante before the master save.
                    ogMaestra.LugarExpedicion = Comprobante.LugarExpedicion
                    Dim gMaestraID As Integer = bm.Save(ogMaestra, CStr(dr(CAMPO_PDF_XML)), Nothing)

                    If gMaestraID > 0 Then
                        dr(Constantes.CampoBook.CAMPO_ESTADO) = TextosSkin.GUARDANDO_DATOS
                        Dim ogComprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(dr, gMaestraID, Campos.VERSION33, String.Empty)
                        If ogComprobante Is Nothing Then Throw New Exception(ExceptionsSkin.EXCEPCION_AL_PROCESAR)
                        ' The comprobante ID returned here, not the master ID, keys the
                        ' per-product taxes.
                        Dim gComprobanteID As Integer = bg.Save(ogComprobante)


                        Dim bimpuestoProducto As New CLS_ImpuestoProducto_BAL
                        Dim Impuestos As List(Of CLS_ImpuestoProducto_Info) = bimpuestoProducto.GetImpuestos(gComprobanteID, ogComprobante)
                        bimpuestoProducto.SaveList(Impuestos)

                        ' Local retentions are merged with the document-level ones. The block runs
                        ' when either source is non-empty.
                        Dim letasRetLocal As List(Of CLS_gRetencionesInfo) = bIoXml.GetRetencionesLocales33(gMaestraID, Comprobante)
                        If Comprobante.Impuestos.Retenciones.Count > 0 OrElse letasRetLocal.Count > 0 Then
                            Dim _Retenciones As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(dr, gMaestraID, Campos.VERSION33)
                            _Retenciones.AddRange(letasRetLocal)
                            For Each Retencion As CLS_gRetencionesInfo In _Retenciones
                                br.Save(Retencion)
                            Next
                        End If

                        ' Local transfers are merged the same way, with an extra null and count
                        ' check before AddRange.
                        Dim ltrasladosLocales As List(Of CLS_gTrasladosInfo) = bIoXml.GetTrasladosLocales33(gMaestraID, Comprobante)
                        If Comprobante.Impuestos.Traslados.Count > 0 OrElse ltrasladosLocales.Count > 0 Then
                            Dim _Traslados As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(dr, gMaestraID, Campos.VERSION33)

                            If ltrasladosLocales IsNot Nothing AndAlso ltrasladosLocales.Count > 0 Then
                                _Traslados.AddRange(ltrasladosLocales)
                            End If

                            For Each Traslado As CLS_gTrasladosInfo In _Traslados
                                bt.Save(Traslado)
                            Next
                        End If

                        'Complemento Comercio Exterior
                        If _foreignTradeList IsNot Nothing AndAlso _foreignTradeList.Count > 0 Then
                            Dim bComeceior As New CLS_gComercioExteriorBAL With {.ConnectionString = SystemConnectionString}
                            'borrar comercio exterior asociado a esta factura
                            _foreignTradeList(0).OperacionId = gMaestraID
                            bComeceior.DeleteComercioExterior("idgComercioExterior", gMaestraID)
                            ' Goods and their specific descriptions are saved only when this
                            ' returns a positive ID. A failed save leaves them unwritten without
                            ' raising an error.
                            Dim idComercioExterior As Integer = bComeceior.Save_ComercioExterior(_foreignTradeList(0), gMaestraID)
                            If idComercioExterior > 0 Then
                                If _foreignTradeList(0).Mercancias.Count > 0 Then
                                    'Borrar mercancias del id de CE
                                    bComeceior.DeleteComercioExterior("idgMercancia", idComercioExterior)
                                    For Each ogMercancia As CLS_Mercancia In _foreignTradeList(0).Mercancias
                                        ogMercancia.OperacionId = idComercioExterior
                                        Dim idMercancia As Integer = bComeceior.Save_Mercancia(ogMercancia, idComercioExterior)
                                        If idMercancia > 0 Then
                                            If ogMercancia.DescripcionesEspecificas.Count > 0 Then
                                                'Borrar DescripcionEspecifica
                                                bComeceior.DeleteComercioExterior("idgDescripcionEspecifica", idMercancia)
                                                For Each ogDescripcionEspecifica As CLS_DescripcionEspecifica In ogMercancia.DescripcionesEspecificas
                                                    ogDescripcionEspecifica.OperacionId = idMercancia
                                                    bComeceior.Save_DescripcionEspecifica(ogDescripcionEspecifica, idMercancia)
                                                Next
                                            End If
                                        End If

                                    Next
                                End If
                            End If
                        End If
                        'Termina guardar el complemento

                        dr(Constantes.CampoBook.CAMPO_ESTADO) = TextosSkin.DATOS_GUARDADOS
                        ' The row and resultValues are updated only when the master save returned
                        ' a positive ID.
                        resultValues.IdgMaestra = gMaestraID
                        dr(Constantes.CampoBook.CAMPO_GMAESTRA_ID) = gMaestraID
                        resultValues.Message = CType(dr(CAMPO_ESTADO), String)
                    End If
                End If

            Else
                ' Reached when no master object could be built from the row. The catch below
                ' replaces this message with the formatted one.
                Throw New Exception("")
            End If

        Catch ex As Exception
            ' Only the inner message is carried into the new exception. The original stack trace
            ' and exception type are not kept.
            Throw New Exception(String.Format(ExceptionsSkin.EXCEPCION_AL_PROCESAR_2, ex.Message))
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' fdbCarpeta is shared by the source and destination buttons, and its SelectedPath carries
    ''' over between uses, so the box is only filled on OK. If sender is not a ButtonEdit, the
    ''' resulting error is shown in the message box.
    ''' </summary>
    Private Sub BrowseSourceFolderClick(sender As Object, e As ButtonPressedEventArgs)
        Try
            ' The empty-path check means an OK with no folder chosen leaves the box unchanged.
            If fdbCarpeta.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(fdbCarpeta.SelectedPath) Then
                TryCast(sender, ButtonEdit).Text = fdbCarpeta.SelectedPath
            End If
        Catch ex As Exception
            ' The stack trace is shown together with the message in the dialog.
            MessageBox.Show(ex.Message + vbNewLine + ex.StackTrace, "Excepcion al seleccionar la carpeta", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Same shared dialog as the source button, filled only on OK as well.
    ''' </summary>
    Private Sub BrowseDestinationFolderClick(sender As Object, e As ButtonPressedEventArgs)
        Try
            ' The same OK-and-non-empty rule as the source button applies here.
            If fdbCarpeta.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(fdbCarpeta.SelectedPath) Then
                TryCast(sender, ButtonEdit).Text = fdbCarpeta.SelectedPath
            End If
        Catch ex As Exception
            ' Errors here are reported with the same caption as the source button, so the dialog
            ' does not tell the two buttons apart.
            MessageBox.Show(ex.Message + vbNewLine + ex.StackTrace, "Excepcion al seleccionar la carpeta", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
