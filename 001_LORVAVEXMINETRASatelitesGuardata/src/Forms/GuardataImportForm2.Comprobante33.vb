' Imports one CFDI 3.3 XML file, named by a grid DataRow, into the database. It also holds folder
' pickers, a SAT status check and discount helpers. The file is read twice: as text (stripped of
' addenda and complement nodes) into a DataSet, and as a typed Comprobante. Both views feed a
' master record, its detail, taxes and complements. The import takes one of three paths: one
' master per Nomina 1.2 receipt, one master per payment of a type P comprobante, or a single
' master for any other comprobante. Results go back into the Row's ResultMessage and IdgMaestra
' columns and into BitacoraInfo, and a saved file is moved under ProcessedPath with a year-month
' folder suffix.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

Namespace Forms
    Partial Public Class GuardataImportForm2
        Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

        ''' <summary>
        ''' Row must supply FullFileName, Origen, ResultMessage and IdgMaestra. Failures to build
        ''' the master or detail objects are thrown rather than written to ResultMessage, so they
        ''' reach the caller. Row, BitacoraInfo and ProcessedPath are the only parameters this
        ''' method reads.
        ''' </summary>
        Private Sub importar_comprobante3_3(ByVal Row As DataRow, ByVal Counter As Integer, ByVal BitacoraInfo As CLS_BitacoraInfo, ByVal ProcessedPath As String, ByVal ErrorPath As String)
            '03 Noviembre 2017
            '01 Febrero 2018


            Dim GMaestraBAL As New CLS_gMaestraBAL
            Dim GComprobanteBAL As New CLS_gComprobanteBAL
            Dim BitacoraBAL As New CLS_BitacoraBAL
            Dim gTrasladosBAL As New CLS_gTrasladosBAL
            Dim gRetencionesBAL As New CLS_gRetencionesBAL
            Dim ReciboBAL As New CLS_ReciboBAL
            ' Starts as an empty list, so unless a Nomina 1.2 table is found the receipt branch
            ' below is skipped (Count = 0) and control falls to the payment or ordinary path.
            Dim oNomina3_3 As New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
            ' Collects ClaveNomina values during the receipt loop, which reads them back by the
            ' position held in iterator.
            Dim DocumentoRelacionado As New List(Of String)
            ' Zero-based receipt counter. The first receipt keeps the original uuid, and later
            ' ones get a "-n" suffix from this value.
            Dim iterator As Integer = 0

            Dim TotalPercepcion As Decimal = 0
            Dim neto As Decimal = 0
            Dim TotalDeduciones As Decimal = 0

            Dim GMaestraID As Integer
            Dim nBal As New CLS_IoXMLBAL
            Dim gComprobanteInfo As CLS_ComprobanteInfo
            gComprobanteInfo = New CLS_ComprobanteInfo
            ' Maps the two-character sequences back to ü and Ü before parsing, so these letters
            ' reach the DataSet intact.
            gComprobanteInfo.CFDXML = nBal.ReadTextFile(Row("FullFileName").ToString.Trim, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
            ' Both removals edit gComprobanteInfo.CFDXML in place, and they must run before the
            ' StringReader below, because the DataSet is built from the edited text rather than
            ' from the file.
            nBal.RemoveAddendaNode(gComprobanteInfo)
            nBal.RemoveComplementosNode(gComprobanteInfo)

            Dim xmlSR As New System.IO.StringReader(gComprobanteInfo.CFDXML)
            Dim xmlDS As New DataSet
            ' ReadXml infers one table per element name, which is why the Nomina check below looks
            ' the table up by name.
            xmlDS.ReadXml(xmlSR)
            Dim gMaestraInfo As CLS_gMaestraInfo
            Dim TempUUID As String

            ' The master comes from the Row's columns, while the typed Comprobante on the next
            ' lines is loaded from the file itself. Later steps mix both sources.
            gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)
            Dim Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante
            Comprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(CType(Row("FullFileName"), String))

            If gMaestraInfo Is Nothing Then
                Throw New Exception("No he podido crear el objeto gMaestraInfo")
            End If
            ' Keeps the untouched uuid, because the receipt loop rewrites gMaestraInfo.uuid on
            ' every pass after the first.
            TempUUID = gMaestraInfo.uuid

            ' Header discount, or the sum of line discounts when the header has none. The receipt
            ' path later overwrites this with each receipt's total deductions.
            gMaestraInfo.Descuento = CDbl(GetDescuento33(Comprobante))
            nBal.SetImpuestoISH(gMaestraInfo, Comprobante)

            'Saber la versión del complemento
            If xmlDS IsNot Nothing Then
                ' Only a Version of exactly "1.2" on the first Nomina row fills the list. Any
                ' other version leaves it empty, and the file is imported as a non-receipt.
                If xmlDS.Tables.Contains("Nomina") Then
                    If xmlDS.Tables("Nomina").Rows.Count > 0 Then
                        'Revisamos si viene el campo Version
                        If xmlDS.Tables("Nomina").Columns.Contains("Version") Then
                            'Validamos si viene la version 1.2
                            If xmlDS.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then
                                'consideramos que es nomina versión 1.2
                                oNomina3_3 = ReciboBAL.CreateNomina12Object3_3_List(xmlDS, Comprobante)
                            End If
                        End If
                    End If
                End If
            End If

            ' Runs only for this exact Origen text, and before the per-receipt loop.
            ' DocumentoRelacionado is still empty at this point and NominaId is an empty string.
            If gMaestraInfo.Origen = "Recibos de Nómina" Then
                Dim NominaId As String
                NominaId = String.Empty

                Call ReciboBAL.Save3_3_List(CType(Row("FullFileName"), String), oNomina3_3, Comprobante, DocumentoRelacionado, NominaId, gMaestraInfo.uuid)
            End If

            ' The six flags are passed as a positional list with no keys, so the order of the Add
            ' calls is what tells each check box apart.
            If String.IsNullOrEmpty(CType(Row("Origen"), String)) = False Then
                Dim MaestrasToProcess As New List(Of Boolean)
                MaestrasToProcess.Add(ClienteCheckEdit.Checked)
                MaestrasToProcess.Add(ProveedorCheckEdit.Checked)
                MaestrasToProcess.Add(TrabajadorCheckEdit.Checked)
                MaestrasToProcess.Add(ProductoCheckEdit.Checked)
                MaestrasToProcess.Add(ProdProveedorCheckEdit.Checked)
                MaestrasToProcess.Add(ProdTrabajadorCheckEdit.Checked)
                Dim GADBAL As New CLS_AdditionalComponentsBAL
                GADBAL.FillAdditionalBooks(gMaestraInfo.Origen, CType(Row("FullFileName"), String), MaestrasToProcess)
            End If

            'Viene el complemento de recibos
            If oNomina3_3 IsNot Nothing AndAlso oNomina3_3.Count > 0 Then
                Dim ProcessedSubPath As String = Nothing
                For Each nomina In oNomina3_3
                    ' Example: TotalPercepciones 10000, TotalOtrosPagos 500 and TotalDeducciones
                    ' 1500 give Subtotal 10500, Total 9000 and Descuento 1500 for this receipt's
                    ' master and detail.
                    TotalPercepcion = nomina.TotalPercepciones + nomina.TotalOtrosPagos
                    neto = TotalPercepcion - nomina.TotalDeducciones
                    TotalDeduciones = nomina.TotalDeducciones

                    'Para el complemento de Recibos llenamos automaticamente la forma
                    If Not String.IsNullOrEmpty(gMaestraInfo.ClaveNomina) Then DocumentoRelacionado.Add(gMaestraInfo.ClaveNomina)
                    'Debo traer la UUID desde Documentos Relacionados
                    Call ReciboBAL.FillgMaestraObjectWithRecibo12_3_3_List(gMaestraInfo, nomina)
                    gMaestraInfo.ClaveNomina = DocumentoRelacionado(iterator)

                    ' Keeps uuids distinct across receipts of one file. With TempUUID "U", the
                    ' receipts get "U", "U-1", "U-2".
                    If iterator > 0 Then
                        gMaestraInfo.uuid = String.Format("{0}-{1}", TempUUID, iterator)
                    End If

                    'Guardamos el gMaestraInfo
                    'Es llenado automaticamente
                    gMaestraInfo.Subtotal = CDbl(TotalPercepcion)
                    gMaestraInfo.Total = CDbl(neto)
                    gMaestraInfo.Descuento = CDbl(TotalDeduciones)
                    ' A positive ID means the master was stored. Otherwise the whole detail block
                    ' is skipped, but iterator still advances, so later suffixes keep their
                    ' positions.
                    GMaestraID = GMaestraBAL.Save(gMaestraInfo, CType(Row("FullFileName"), String), Nothing)

                    If GMaestraID > 0 Then
                        'Detalle 
                        Row("ResultMessage") = "Creando detalle.."
                        Dim gComprobanteInfoLocal As CLS_gComprobanteInfo

                        ' The detail is built from the Row, so it is the same for every receipt.
                        ' Only the uuid and the three amounts below are overridden per receipt.
                        gComprobanteInfoLocal = CLS_IoXMLBAL.CreategComprobanteObject(Row, GMaestraID, "3.3", "")

                        If gComprobanteInfoLocal Is Nothing Then
                            Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")
                        End If

                        'Antes de guardar el comprobante actualizamos el uuid
                        If iterator > 0 Then
                            gComprobanteInfoLocal.UUID = String.Format("{0}-{1}", TempUUID, iterator)
                        End If

                        'Puede cambiar el Subtotal, Total y Descuento en el lapso de TimbraFactura y guardarXML
                        'Es llenado automaticamente
                        gComprobanteInfoLocal.Subtotal = CDbl(TotalPercepcion)
                        gComprobanteInfoLocal.Total = CDbl(neto)
                        gComprobanteInfoLocal.Descuento = CDbl(TotalDeduciones)

                        Call GComprobanteBAL.Save(gComprobanteInfoLocal)

                        'Guardamos los impuestos (esto es solo para el XML)
                        If Comprobante.Impuestos.Retenciones.Count > 0 Then
                            Dim gRetencionesCol As List(Of CLS_gRetencionesInfo)
                            gRetencionesCol = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, GMaestraID, "3.3")

                            For Each gRetencionInfo As CLS_gRetencionesInfo In gRetencionesCol
                                gRetencionesBAL.Save(gRetencionInfo)
                            Next
                        End If

                        'Guardamos los impuestos (esto es solo para el XML)
                        If Comprobante.Impuestos.Traslados.Count > 0 Then
                            Dim gTrasladosCol As List(Of CLS_gTrasladosInfo)
                            gTrasladosCol = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, GMaestraID, "3.3")

                            For Each gTrasladoInfo As CLS_gTrasladosInfo In gTrasladosCol
                                gTrasladosBAL.Save(gTrasladoInfo)
                            Next
                        End If

                        ' A payment-type comprobante that also carries receipts gets its payments
                        ' stored under each receipt's master.
                        If Comprobante.TipoDeComprobante = Facturak.c_TipoDeComprobante.P Then
                            Call ReciboBAL.Save3_3Pagos(CType(Row("FullFileName"), String), GMaestraID, GMaestraBAL.ConnectionString, True)
                        End If

                        ' Uses the ClaveNomina and uuid set on this pass, including the "-n"
                        ' suffix for later receipts.
                        Call ReciboBAL.ActualizarComprobanteIdXUUID(gMaestraInfo.ClaveNomina, gMaestraInfo.uuid)
                        Row("ResultMessage") = "Importado ok"
                        ' Each successful pass overwrites these, so after the loop BitacoraInfo
                        ' and the Row show the last saved receipt's ID.
                        BitacoraInfo.IdgMaestra = GMaestraID
                        Row("IdgMaestra") = GMaestraID
                        BitacoraInfo.Message = CType(Row("ResultMessage"), String)
                        ' The folder suffix comes from the invoice date, e.g. March 2018 gives
                        ' "_201803". The file is moved once, after the last receipt, which still
                        ' reads it.
                        ProcessedSubPath = gComprobanteInfoLocal.InvoiceDate.ToString("_yyyyMM")
                    End If
                    iterator += 1
                    ' Clearing the ID keeps the next Save from receiving the previous receipt's
                    ' key. The same object is reused for every receipt.
                    gMaestraInfo.ID = 0
                Next
                ' Stays Nothing when no receipt was saved, and then the file is left where it is.
                If ProcessedSubPath IsNot Nothing Then Call CLS_IoXMLBAL.Movexml(CType(Row("FullFileName"), String), ProcessedPath, ProcessedSubPath)

            Else
                'No es Recibo y ya tenemos el gMaestraInfo así que vamos a checar si es de Pago
                If Comprobante.TipoDeComprobante = Facturak.c_TipoDeComprobante.P Then 'Complemento de pagos
                    Dim ComplementoPagosBal As New CLS_ComplementosPagosBAL
                    ' Each CLS_Pago carries its related documents and taxes, which are inserted
                    ' below in parent-then-child order.
                    Dim PagosList As List(Of CLS_Pago) = ComplementoPagosBal.GetListPagosFromXML(CType(Row("FullFileName"), String), True)

                    ' When the list is Nothing, nothing is saved, ResultMessage is left unchanged
                    ' and the file is not moved.
                    If PagosList IsNot Nothing Then
                        Dim tempGMaestraID As Integer = 0
                        Dim _i As Integer = 0
                        Dim tempInvoiceDate As Date
                        ' Captured before the loop, because the loop rewrites gMaestraInfo.uuid
                        ' from the second payment on.
                        Dim pagoUUID As String = gMaestraInfo.uuid

                        For Each oPagoItem As CLS_Pago In PagosList
                            ' One master per payment. ID is reset so each Save stores a new record
                            ' carrying that payment's date and amount.
                            gMaestraInfo.ID = 0
                            gMaestraInfo.FechaPago = CDate(oPagoItem.FechaPago)
                            gMaestraInfo.MontoPago = CDec(oPagoItem.Monto)
                            gMaestraInfo.IsValid = True

                            ' With pagoUUID "P", three payments get the uuids "P", "P-1" and "P-2"
                            ' on both the master and the detail.
                            If _i > 0 Then gMaestraInfo.uuid = String.Format("{0}-{1}", pagoUUID, _i.ToString)

                            tempGMaestraID = GMaestraBAL.Save(gMaestraInfo, CType(Row("FullFileName"), String), Nothing)

                            ' The detail is built from the Row for every payment, so all payments
                            ' share its data apart from the uuid and the master ID.
                            Dim tempgComprobanteInfoLocal As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, tempGMaestraID, "3.3", "")
                            If _i > 0 Then tempgComprobanteInfoLocal.UUID = String.Format("{0}-{1}", pagoUUID, _i.ToString)
                            GComprobanteBAL.Save(tempgComprobanteInfoLocal)
                            tempInvoiceDate = tempgComprobanteInfoLocal.InvoiceDate

                            ' Parent keys are chained down the levels. The master ID goes on the
                            ' payment, the ID from Insert2 goes on its documents and taxes, and
                            ' the ID from Insert4 goes on that tax's retentions and transfers.
                            ' Each parent is therefore inserted before its children.
                            oPagoItem.OperacionId = tempGMaestraID
                            Dim oReceptorId As Integer = ComplementoPagosBal.Insert2(oPagoItem, GMaestraBAL.ConnectionString)

                            ' Documentos relacionados, por pago
                            For Each documento As CLS_DoctoRelacionado In oPagoItem.Documentos
                                documento.OperacionId = oReceptorId
                                ComplementoPagosBal.Insert3(documento, GMaestraBAL.ConnectionString)
                            Next

                            For Each oImpuesto As CLS_Impuestos In oPagoItem.Impuestos
                                oImpuesto.OperacionId = oReceptorId
                                Dim oImpuestoId As Integer = ComplementoPagosBal.Insert4(oImpuesto, GMaestraBAL.ConnectionString)

                                ' Insertar Retenciones
                                For Each retencion As CLS_Retencion In oImpuesto.Retenciones
                                    retencion.OperacionId = oImpuestoId
                                    ComplementoPagosBal.Insert5(retencion, GMaestraBAL.ConnectionString)
                                Next

                                ' Insertar Traslados
                                For Each traslado As CLS_Traslado In oImpuesto.Traslados
                                    traslado.OperacionId = oImpuestoId
                                    ComplementoPagosBal.Insert6(traslado, GMaestraBAL.ConnectionString)
                                Next
                            Next
                            _i += 1
                        Next
                        ' Set once after the loop. With an empty list the Row still reads
                        ' "Importado ok" with IdgMaestra 0, and the move below is skipped.
                        Row("ResultMessage") = "Importado ok"

                        BitacoraInfo.IdgMaestra = tempGMaestraID
                        Row("IdgMaestra") = tempGMaestraID

                        BitacoraInfo.Message = CType(Row("ResultMessage"), String)
                        ' tempGMaestraID and tempInvoiceDate hold the last payment's values, so
                        ' the folder suffix comes from the last detail saved.
                        If tempGMaestraID > 0 Then
                            Call CLS_IoXMLBAL.Movexml(CType(Row("FullFileName"), String), ProcessedPath, tempInvoiceDate.ToString("_yyyyMM"))
                        End If
                    End If
                Else
                    ' Ordinary path: a single master taking LugarExpedicion from the typed
                    ' Comprobante.
                    Dim LugarExpedicion As String
                    LugarExpedicion = Comprobante.LugarExpedicion
                    gMaestraInfo.LugarExpedicion = LugarExpedicion
                    GMaestraID = GMaestraBAL.Save(gMaestraInfo, CType(Row("FullFileName"), String), Nothing)

                    If GMaestraID > 0 Then
                        'Detalle 
                        Row("ResultMessage") = "Creando detalle.."
                        Dim gComprobanteInfoLocal As CLS_gComprobanteInfo

                        gComprobanteInfoLocal = CLS_IoXMLBAL.CreategComprobanteObject(Row, GMaestraID, "3.3", "")

                        If gComprobanteInfoLocal Is Nothing Then
                            Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")
                        End If

                        Dim Impuestos32Col As List(Of CLS_ImpuestoProducto_Info)
                        ' The detail's key from Save is what links the per-product tax rows built
                        ' on the next lines.
                        Dim ComprobanteID As Integer = GComprobanteBAL.Save(gComprobanteInfoLocal)

                        Dim ImpuestoProductoBAL As New CLS_ImpuestoProducto_BAL
                        Impuestos32Col = ImpuestoProductoBAL.GetImpuestos(ComprobanteID, gComprobanteInfoLocal)
                        ImpuestoProductoBAL.SaveList(Impuestos32Col)

                        'Retenciones locales
                        Dim RetencionesLocales33Col As List(Of CLS_gRetencionesInfo)
                        ' Local retentions come from the typed Comprobante and are added after the
                        ' header retentions. Example: 2 header and 1 local give 3 saved rows. If
                        ' either list has entries, both are gathered.
                        RetencionesLocales33Col = nBal.GetRetencionesLocales33(GMaestraID, Comprobante)

                        If Comprobante.Impuestos.Retenciones.Count > 0 OrElse RetencionesLocales33Col.Count > 0 Then
                            Dim gRetencionesCol As List(Of CLS_gRetencionesInfo)
                            gRetencionesCol = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, GMaestraID, "3.3")
                            gRetencionesCol.AddRange(RetencionesLocales33Col)

                            For Each gRetencionInfo As CLS_gRetencionesInfo In gRetencionesCol
                                gRetencionesBAL.Save(gRetencionInfo)
                            Next
                        End If

                        'Traslados locales
                        Dim TrasladosLocales33Col As List(Of CLS_gTrasladosInfo)
                        ' Same merge as retentions. The local list is appended only when it is
                        ' present and non-empty.
                        TrasladosLocales33Col = nBal.GetTrasladosLocales33(GMaestraID, Comprobante)

                        If Comprobante.Impuestos.Traslados.Count > 0 OrElse TrasladosLocales33Col.Count > 0 Then
                            Dim gTrasladosCol As List(Of CLS_gTrasladosInfo)
                            gTrasladosCol = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, GMaestraID, "3.3")
                            If TrasladosLocales33Col IsNot Nothing AndAlso TrasladosLocales33Col.Count > 0 Then gTrasladosCol.AddRange(TrasladosLocales33Col)

                            For Each gTrasladoInfo As CLS_gTrasladosInfo In gTrasladosCol
                                gTrasladosBAL.Save(gTrasladoInfo)
                            Next
                        End If

                        'Cuando el comprobante es cargado, se extrae el comerciante y se carga en lista 
                        If Me.ComplementoComercioExterior IsNot Nothing Then
                            If Me.ComplementoComercioExterior.Count > 0 Then
                                Dim oComercio As New CLS_gComercioExteriorBAL
                                Me.ComplementoComercioExterior(0).OperacionId = GMaestraID

                                oComercio.DeleteComercioExterior("ComercioExterior", GMaestraID)

                                Dim oComercioExteriorId As Integer = oComercio.Save_ComercioExterior(Me.ComplementoComercioExterior(0), GMaestraID)

                                'Mercancias
                                If oComercioExteriorId > 0 Then
                                    ' Children are deleted only when new children exist. A
                                    ' complement with no goods leaves any earlier goods rows in
                                    ' place.
                                    If Me.ComplementoComercioExterior(0).Mercancias.Count > 0 Then
                                        oComercio.DeleteComercioExterior("Mercancia", oComercioExteriorId)

                                        For Each mercancia As CLS_Mercancia In Me.ComplementoComercioExterior(0).Mercancias
                                            mercancia.OperacionId = oComercioExteriorId

                                            Dim mercanciaId As Integer = oComercio.Save_Mercancia(mercancia, oComercioExteriorId)

                                            'Descripciones especificas
                                            If mercanciaId > 0 Then
                                                If mercancia.DescripcionesEspecificas.Count > 0 Then
                                                    oComercio.DeleteComercioExterior("DescripcionEspecifica", mercanciaId)

                                                    For Each descripcion As CLS_DescripcionEspecifica In mercancia.DescripcionesEspecificas
                                                        descripcion.OperacionId = mercanciaId
                                                        oComercio.Save_DescripcionEspecifica(descripcion, mercanciaId)
                                                    Next
                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                            End If
                        End If

                        Row("ResultMessage") = "Importado ok"

                        BitacoraInfo.IdgMaestra = GMaestraID
                        Row("IdgMaestra") = GMaestraID

                        BitacoraInfo.Message = CType(Row("ResultMessage"), String)
                        ' Moved only after all tax and complement rows are written, using the
                        ' detail's invoice date for the suffix.
                        Call CLS_IoXMLBAL.Movexml(CType(Row("FullFileName"), String), ProcessedPath, gComprobanteInfoLocal.InvoiceDate.ToString("_yyyyMM"))
                    End If
                End If
            End If
        End Sub

#Region "Eventos de Buzón de Entrada"

        ''' <summary>
        ''' The chosen folder is written only when the dialog is confirmed with a non-empty SelectedPath.
        ''' Errors are shown with the stack trace.
        ''' </summary>
        Private Sub ImportXMLRecibidasEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibidasEdit.ButtonClick
            Try
                If Me.FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(Me.FolderBrowserDialog1.SelectedPath) Then
                    Dim s As DevExpress.XtraEditors.ButtonEdit
                    s = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                    s.Text = Me.FolderBrowserDialog1.SelectedPath
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Works like the received-invoices handler. Both share FolderBrowserDialog1, whose
        ''' SelectedPath keeps the last folder chosen in either editor.
        ''' </summary>
        Private Sub ImportXMLRecibosEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibosEdit.ButtonClick
            Try
                If Me.FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(Me.FolderBrowserDialog1.SelectedPath) Then
                    Dim s As DevExpress.XtraEditors.ButtonEdit
                    s = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                    s.Text = Me.FolderBrowserDialog1.SelectedPath
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

#End Region

#Region "No. Certificado SAT"

        ''' <summary>
        ''' Re-queries the SAT status of an already imported row and updates its cancellation
        ''' fields. Row("IdgMaestra") must hold the stored master ID. Throws when no company with a
        ''' non-zero Id is configured.
        ''' </summary>
        Private Sub ValidarDocumento(ByVal Row As DataRow)
            'Catálogo de Operaciones

            Dim CompaniaBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaBal.GetCompaniaInfo()

            If CompaniaInfo Is Nothing OrElse CompaniaInfo.Id = 0 Then
                Throw New Exception("No tiene una empresa configurada.")
            End If

            Dim GMaestraBAL As New CLS_gMaestraBAL
            Dim gMaestraInfo As CLS_gMaestraInfo
            gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)
            If gMaestraInfo IsNot Nothing Then
                ' The master is rebuilt from the Row, but its ID is taken from IdgMaestra, so the
                ' status update targets the existing record.
                gMaestraInfo.ID = CInt(Row("IdgMaestra"))

                'Si el comprobante es cancelado o Errores XML
                Dim myValido As Boolean = True 'Asumimos que es válido.
                Dim isCancelado As Boolean = False
                Dim mensajeCANCELADO As Integer = 0
                Dim mensajeOK As Integer = 0
                Dim mensajeError As Integer = 0

                Dim gMaestraBAL1 = New CLS_gMaestraBAL()
                Dim xDoc As New System.Xml.XmlDocument
                Dim xmlDataSet As New DataSet

                ' Parses the stored XML and throws on malformed input before any status query is
                ' made.
                xDoc.LoadXml(gMaestraInfo.XML)
                'Forzar el reemplazo de las cadenas de los nodos de complementos
                Dim nBal As New CLS_IoXMLBAL
                Dim gComprobanteInfo As CLS_ComprobanteInfo
                gComprobanteInfo = New CLS_ComprobanteInfo
                gComprobanteInfo.CFDXML = gMaestraInfo.XML
                nBal.RemoveAddendaNode(gComprobanteInfo)
                nBal.RemoveComplementosNode(gComprobanteInfo)

                ' As in the import, the DataSet is read from the text after the addenda and
                ' complement nodes are removed.
                Dim xmlSR As New System.IO.StringReader(gComprobanteInfo.CFDXML)
                xmlDataSet.ReadXml(xmlSR)


                Dim dt As New DataTable
                dt = xmlDataSet.Tables(0)
                ' Assumes the first inferred table is the comprobante root with a "total" column,
                ' and reads only its first row.
                Dim total As Decimal = CDec(dt.Rows(0).Item("total").ToString())

                Dim fechaCertificacionSAT As New Date

                Dim cBAL As New CLS_ComprobanteBAL

                Dim operationBAL As New CLS_gMaestraBAL

                ' The query uses both RFCs, the total and the uuid. Only "VIGENTE" and "CANCELADO"
                ' are acted on. Any other reply leaves the record untouched.
                Dim estatusComprobante As String = cBAL.EstatusAnteSAT(gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, CDbl(total), gMaestraInfo.uuid)
                Dim validarFechaCertificacionSAT = (estatusComprobante = "VIGENTE" Or estatusComprobante = "CANCELADO")
                If validarFechaCertificacionSAT Then
                    isCancelado = True
                    If estatusComprobante = "VIGENTE" Then myValido = True
                    If estatusComprobante = "CANCELADO" Then myValido = False
                End If
                If isCancelado Then
                    ' Both recognised statuses set IsValid True. Only Cancelado and Informacion
                    ' tell a cancelled comprobante from a valid one.
                    If myValido = False Then
                        mensajeCANCELADO += 1
                        gMaestraInfo.Cancelado = True
                        gMaestraInfo.Informacion = "Cancelado"
                        gMaestraInfo.IsValid = True

                    Else
                        gMaestraInfo.Cancelado = False
                        gMaestraInfo.Informacion = "Documento Válido."
                        gMaestraInfo.IsValid = True
                    End If

                    'Actualización en la Fecha de Cambio de Estatus para cuando es cancelado o Válido
                    Dim result As Integer = 0
                    ' Persists the changed status fields together with the date of the status
                    ' change.
                    result = CInt(operationBAL.ActualizarFechaCambioEstatus(gMaestraInfo))
                    If result > 0 Then

                    End If
                Else
                    mensajeError += 1
                End If
                ' Lets the form process pending window messages after the status query and update.
                Application.DoEvents()
            End If
        End Sub

#End Region

#Region "Obtiene Importe de Descuento"

        Private Function GetDescuento33(ByVal Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante) As Decimal
            Dim descuento As Double = CDbl(Comprobante.Descuento)

            If descuento = 0 Then
                For elemento As Integer = 0 To Comprobante.Conceptos.Count - 1
                    descuento += If(Comprobante.Conceptos(elemento).Descuento > 0, CDbl(Comprobante.Conceptos(elemento).Descuento), 0)
                Next
            End If

            Return CDec(descuento)
        End Function

        ''' <summary>
        ''' Returns only the header discount, with no fallback to line discounts.
        ''' </summary>
        Private Function GetDescuento32(ByVal Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante) As Decimal
            Dim descuento As Double = CDbl(Comprobante.descuento)

            Return CDec(descuento)
        End Function

#End Region

    End Class
End Namespace
