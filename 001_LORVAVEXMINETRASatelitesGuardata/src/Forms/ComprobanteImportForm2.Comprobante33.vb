' Imports one CFDI 3.3 XML file, named by the FullFileName column of a grid DataRow, into the
' database, and writes the outcome back to that row and to the log object it is given. The import
' takes one of three paths: one master record per payroll 1.2 receipt, one per payment of a
' payment CFDI, or a single master record with its taxes and foreign-trade data. Each master
' record is saved first, and its returned id becomes the key for every child row saved after it.
' The other methods pick folders into the two ButtonEdits, recheck a stored document's status with
' EstatusAnteSAT and work out a document's discount.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Presentation

Namespace Forms
Partial Public Class ComprobanteImportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Importacion Masiva"


    ''' <summary>
    ''' Efecto: Importa el CFDi a la estructura de la DB de lormeDor.
    ''' Fecha: Junio/2012.
    ''' Modificacion: Julio/14/2015.
    ''' </summary>
    Private Sub importar_comprobante3_3(ByVal Row As DataRow, ByVal Counter As Integer, ByVal BitacoraInfo As CLS_BitacoraInfo, ProcessedPath As String, ErrorPath As String)
        ' Any failure in the steps below ends in the Catch, which throws a new exception carrying
        ' only the original message prefixed with the method name.
        Try
            Dim CLS_gMaestraBAL As New CLS_gMaestraBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim CLS_gComprobanteBAL As New CLS_gComprobanteBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim CLS_gTrasladosBAL As New CLS_gTrasladosBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim CLS_gRetencionesBAL As New CLS_gRetencionesBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim CLS_ReciboBAL As New CLS_ReciboBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            ' The list starts empty rather than Nothing, so a file without a version 1.2 Nomina
            ' table keeps Count at 0 and is sent to the payment or ordinary branch further down.
            Dim _NominaList As New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
            Dim TipoDocumentoList As New List(Of String)
            Dim iCounter As Integer = 0
            Dim SubTotal As Decimal = 0
            Dim Total As Decimal = 0
            Dim Descuento As Decimal = 0
            Dim CLS_IoXMLBAL As New CLS_IoXMLBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim ComprobanteInfo As New CLS_ComprobanteInfo
            ' The file text is read and the shown two-character sequences are replaced with ü and
            ' Ü before anything parses it.
            ComprobanteInfo.CFDXML = CLS_IoXMLBAL.ReadTextFile(Row!FullFileName.ToString().Trim).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
            ' Addenda and complement nodes are taken out of this text copy only, and only this
            ' copy feeds the DataSet; _3_3 is loaded again from the file on disk further down.
            CLS_IoXMLBAL.RemoveAddendaNode(ComprobanteInfo)
            CLS_IoXMLBAL.RemoveComplementosNode(ComprobanteInfo)


            '---------------------------------------------------

            Dim XMLStringReader As New System.IO.StringReader(ComprobanteInfo.CFDXML)
            Dim Ds As New DataSet()
            ' ReadXml infers one table per repeated element name, so later checks such as
            ' Tables.Contains("Nomina") depend on which elements are still in the stripped text.
            Ds.ReadXml(XMLStringReader)

            '---------------------------------------------------

            Dim GmaestraInfo As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            ' This throw is caught by the outer Catch and rethrown with the method-name prefix.
            If GmaestraInfo Is Nothing Then Throw New Exception("No he podido crear el objeto gMaestraInfo")
            ' The base UUID is kept here because GmaestraInfo.Uuid is overwritten with suffixed
            ' values inside the loops below.
            Dim uuid As String = GmaestraInfo.uuid
            Dim _3_3 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(CType(Row!FullFileName, String))

            ' se obtiene el descuento del CFDI
            GmaestraInfo.Descuento = Convert.ToDouble(GetDescuento33(_3_3))

            ' This runs after the discount is set and before any Save, so whatever it sets on
            ' GmaestraInfo goes into every master record saved from this file.
            CLS_IoXMLBAL.SetImpuestoISH(GmaestraInfo, _3_3)

            ' Payroll objects are built only when the Nomina table has rows and a Version column
            ' whose first row reads "1.2"; any other version leaves the list empty.
            If Ds IsNot Nothing Then
                If Ds.Tables.Contains("Nomina") Then
                    If Ds.Tables("Nomina").Rows.Count > 0 Then
                        If Ds.Tables("Nomina").Columns.Contains("Version") Then

                            If Ds.Tables("Nomina").Rows(0)("Version").ToString() = "1.2" Then
                                _NominaList = CLS_ReciboBAL.CreateNomina12Object3_3_List(Ds, _3_3)
                            End If
                        End If

                    End If
                End If
            End If

            ' si es un recibo de nomina y viene incompleto se completa
            If GmaestraInfo.Origen = "Recibos de Nómina" Then
                Dim mensaje As String = String.Empty
                ' Save3_3_List receives TipoDocumentoList before the payroll loop reads it by
                ' index.
                CLS_ReciboBAL.Save3_3_List(CType(Row!FullFileName, String), _NominaList, _3_3, TipoDocumentoList, mensaje, GmaestraInfo.uuid)
            End If

            ' The six check boxes are passed in a fixed order (client, supplier, worker, product,
            ' supplier product, worker product), so FillAdditionalBooks depends on their position
            ' in the list and not on names.
            If Not String.IsNullOrEmpty(Row("Origen")) Then
                Dim lstBooleanValues As New List(Of Boolean)
                lstBooleanValues.Add(ClienteCheckEdit.Checked)
                lstBooleanValues.Add(ProveedorCheckEdit.Checked)
                lstBooleanValues.Add(TrabajadorCheckEdit.Checked)
                lstBooleanValues.Add(ProductoCheckEdit.Checked)
                lstBooleanValues.Add(ProdProveedorCheckEdit.Checked)
                lstBooleanValues.Add(ProdTrabajadorCheckEdit.Checked)

                Dim CLS_AdditionalComponentsBAL As New CLS_AdditionalComponentsBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                CLS_AdditionalComponentsBAL.FillAdditionalBooks(GmaestraInfo.Origen, CType(Row!FullFileName, String), lstBooleanValues)
            End If


            ' A non-empty payroll list takes priority; only when it is empty does the CFDI type
            ' decide between the payment path and the ordinary path.
            If _NominaList IsNot Nothing AndAlso _NominaList.Count > 0 Then

                For Each item In _NominaList

                    ' Worked example: TotalPercepciones 10000, TotalOtrosPagos 500 and
                    ' TotalDeducciones 1500 give SubTotal 10500, Total 9000 and Descuento 1500.
                    SubTotal = item.TotalPercepciones + item.TotalOtrosPagos
                    Total = SubTotal - item.TotalDeducciones
                    Descuento = item.TotalDeducciones

                    ' ClaveNomina is added only when it is non-empty, yet the line after the fill
                    ' reads TipoDocumentoList(iCounter), so the list must hold an entry for every
                    ' pass up to and including the current one.
                    If Not String.IsNullOrEmpty(GmaestraInfo.ClaveNomina) Then
                        TipoDocumentoList.Add(GmaestraInfo.ClaveNomina)
                    End If
                    ' se envia lleno para todas las veces
                    CLS_ReciboBAL.FillgMaestraObjectWithRecibo12_3_3_List(GmaestraInfo, item)
                    GmaestraInfo.ClaveNomina = TipoDocumentoList(iCounter)

                    ' The first receipt keeps the file's UUID and later ones get a suffix; with
                    ' base UUID "ABC" the second receipt (iCounter 1) becomes "ABC-1" and the
                    ' third "ABC-2".
                    If iCounter > 0 Then
                        GmaestraInfo.Uuid = String.Format("{0}-{1}", uuid, iCounter)
                    End If
                    ' se asignan los importes que se obtuvieron del objeto de la nomina
                    GmaestraInfo.SubTotal = Convert.ToDouble(SubTotal)
                    GmaestraInfo.Total = Convert.ToDouble(Total)
                    GmaestraInfo.Descuento = Convert.ToDouble(Descuento)


                    ' Save returns the new master id. A value of 0 or less skips the detail for
                    ' this receipt without an error, but iCounter still moves on.
                    Dim _Id As Integer = CLS_gMaestraBAL.Save(GmaestraInfo, Row!FullFileName)

                    If _Id > 0 Then
                        Row!ResultMessage = "Creando detalle.."
                        ' The detail object is built from the same Row on every pass, so each
                        ' receipt gets the file's detail and only its UUID and amounts are
                        ' overwritten below.
                        Dim gComprobanteInfo As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, _Id, "3.3", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                        If gComprobanteInfo Is Nothing Then Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")

                        If iCounter > 0 Then
                            gComprobanteInfo.Uuid = String.Format("{0}-{1}", uuid, iCounter)
                        End If
                        gComprobanteInfo.SubTotal = Convert.ToDouble(SubTotal)
                        gComprobanteInfo.Total = Convert.ToDouble(Total)
                        gComprobanteInfo.Descuento = Convert.ToDouble(Descuento)

                        CLS_gComprobanteBAL.Save(gComprobanteInfo)

                        ' Withholdings and transfers are also read from the Row on each pass, so
                        ' each receipt's master id gets its own copy of the file's taxes.
                        If _3_3.Impuestos.Retenciones.Count > 0 Then
                            For Each RetencionInfo As CLS_gRetencionesInfo In CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, _Id, "3.3")
                                CLS_gRetencionesBAL.Save(RetencionInfo)
                            Next
                        End If

                        If _3_3.Impuestos.Traslados.Count > 0 Then
                            For Each TrasladoInfo As CLS_gTrasladosInfo In CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, _Id, "3.3")
                                CLS_gTrasladosBAL.Save(TrasladoInfo)
                            Next
                        End If

                        ' Payment complements are saved here only when a payroll list exists for a
                        ' payment-type CFDI; otherwise the else branch below handles payments.
                        If _3_3.TipoDeComprobante = Facturak.c_TipoDeComprobante.pago Then
                            ' Guardar los complementos de pago
                            CLS_ReciboBAL.Save3_3Pagos(Row!FullFileName, _Id, CLS_gMaestraBAL.ConnectionString, True)
                        End If

                        ' ClaveNomina and the UUID, which may carry a suffix, are passed so the
                        ' matching receipt is tied to the saved comprobante.
                        CLS_ReciboBAL.ActualizarComprobanteIdXUUID(GmaestraInfo.ClaveNomina, GmaestraInfo.uuid)

                        Row!ResultMessage = "Importado ok"
                        ' BitacoraInfo and the row are overwritten on every successful pass, so in
                        ' the end they hold the last receipt's id.
                        BitacoraInfo.IdgMaestra = _Id
                        Row!IdgMaestra = _Id
                        BitacoraInfo.Message = Row!ResultMessage
                    End If
                    iCounter += 1
                    ' GmaestraInfo is reused for the next receipt, so its ID is cleared after each
                    ' save.
                    GmaestraInfo.ID = 0
                Next
            Else
                If _3_3.TipoDeComprobante = Facturak.c_TipoDeComprobante.pago Then
                    Dim _CLS_ComplementosPagosBAL As New CLS_ComplementosPagosBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                    ' If no payment list comes back, nothing is saved and ResultMessage is left
                    ' unchanged.
                    Dim pagosInfo As List(Of CLS_Pago) = _CLS_ComplementosPagosBAL.GetListPagosFromXML(Row!FullFileName, True)
                    If pagosInfo IsNot Nothing Then
                        Dim _Id As Integer = 0
                        Dim iCounter2 As Integer = 0
                        ' The first payment keeps the original UUID and later ones get "-1", "-2"
                        ' and so on, built from this saved value.
                        Dim uuidOriginal As String = GmaestraInfo.uuid

                        For Each pagoInfo As CLS_Pago In pagosInfo
                            ' ID is cleared before each Save because the same GmaestraInfo object
                            ' carries one payment after another.
                            GmaestraInfo.ID = 0
                            GmaestraInfo.FechaPago = Convert.ToDateTime(pagoInfo.FechaPago)
                            GmaestraInfo.MontoPago = Convert.ToDecimal(pagoInfo.Monto)
                            GmaestraInfo.IsValid = True

                            If iCounter2 > 0 Then
                                GmaestraInfo.Uuid = String.Format("{0}-{1}", uuidOriginal, iCounter2.ToString)
                            End If

                            _Id = CLS_gMaestraBAL.Save(GmaestraInfo, Row!FullFileName)
                            ' Unlike the other two branches, a failed master save stops the whole
                            ' file here through the outer Catch.
                            If _Id <= 0 Then Throw New Exception("No he podido guardar el registro maestro del pago.")

                            Dim gComprobanteInfo As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, _Id, "3.3")

                            If iCounter2 > 0 Then
                                gComprobanteInfo.UUID = String.Format("{0}-{1}", uuidOriginal, iCounter2.ToString)
                            End If

                            CLS_gComprobanteBAL.Save(gComprobanteInfo)
                            ' The children are saved in parent-first order because each level
                            ' needs the id returned by the level above it: the master id goes on
                            ' the payment, PagoID on its related documents and taxes, and
                            ' ImpuestoID on that tax's withholdings and transfers.
                            pagoInfo.OperacionId = _Id

                            Dim PagoID As Integer = _CLS_ComplementosPagosBAL.Insert2(pagoInfo, CLS_gMaestraBAL.ConnectionString)

                            For Each docuInfo As CLS_DoctoRelacionado In pagoInfo.Documentos
                                docuInfo.OperacionId = PagoID
                                _CLS_ComplementosPagosBAL.Insert3(docuInfo, CLS_gMaestraBAL.ConnectionString)
                            Next

                            For Each impuInfo As CLS_Impuestos In pagoInfo.Impuestos
                                impuInfo.OperacionId = PagoID
                                Dim ImpuestoID As Integer = _CLS_ComplementosPagosBAL.Insert4(impuInfo, CLS_gMaestraBAL.ConnectionString)

                                For Each retencInfo As CLS_Retencion In impuInfo.Retenciones
                                    retencInfo.OperacionId = ImpuestoID
                                    _CLS_ComplementosPagosBAL.Insert5(retencInfo, CLS_gMaestraBAL.ConnectionString)
                                Next

                                For Each trasladoInfo As CLS_Traslado In impuInfo.Traslados
                                    trasladoInfo.OperacionId = ImpuestoID
                                    _CLS_ComplementosPagosBAL.Insert6(trasladoInfo, CLS_gMaestraBAL.ConnectionString)
                                Next
                            Next

                            iCounter2 += 1
                        Next
                        ' The result is set once, after all payments, and _Id holds the id of the
                        ' last payment saved.
                        Row!ResultMessage = "Importado ok"
                        BitacoraInfo.IdgMaestra = _Id
                        Row!IdgMaestra = _Id
                        BitacoraInfo.Message = Row!ResultMessage
                    End If
                Else
                    ' Only the ordinary branch copies LugarExpedicion into the master record.
                    GmaestraInfo.LugarExpedicion = _3_3.LugarExpedicion
                    Dim _Id As Integer = CLS_gMaestraBAL.Save(GmaestraInfo, Row!FullFileName)

                    If _Id > 0 Then
                        Row!ResultMessage = "Creando detalle.."
                        Dim gComprobanteInfo As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, _Id, "3.3")

                        If gComprobanteInfo Is Nothing Then Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")

                        ' The value returned by this Save is passed to GetImpuestos together with
                        ' the detail object, so the product tax rows are keyed on it.
                        Dim iResult3 As Integer = CLS_gComprobanteBAL.Save(gComprobanteInfo)

                        ' se agrega la grabacion de los impuestos
                        Dim ImpuestosProductoBAL As New CLS_ImpuestoProducto_BAL
                        Dim lstimpuestos As List(Of CLS_ImpuestoProducto_Info)
                        lstimpuestos = ImpuestosProductoBAL.GetImpuestos(iResult3, gComprobanteInfo)
                        ImpuestosProductoBAL.SaveList(lstimpuestos)

                        ' se agrega el aseguramiento del arreglo cuando aparece el nodo Impuestos pero no los hijos
                        ' para los casos en los que se utiliza la retencion local se parsea a objecto le consulta y se agrega
                        ' al arreglo de CLS_gRetencionesInfo
                        Dim localRet As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.GetRetencionesLocales33(_Id, _3_3)
                        ' se agrega el bloque que inserta las retenciones con la bal de retencion.
                        ' ya que en el siguiente for each solo apuntaba a la bal de otra tabla y la grabacion fallaba.
                        If (_3_3.Impuestos.Retenciones.Count > 0 OrElse localRet.Count > 0) Then

                            Dim _gRetenciones As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, _Id, "3.3")
                            ' The withholdings read from the Row come first and the local ones are
                            ' appended after them, so both go through the same gRetenciones save.
                            _gRetenciones.AddRange(localRet)

                            For Each RetencionInfo As CLS_gRetencionesInfo In _gRetenciones
                                CLS_gRetencionesBAL.Save(RetencionInfo)
                            Next
                        End If

                        ' The transfers follow the same rule: saved when either the Impuestos node
                        ' or GetTrasladosLocales33 yields at least one.
                        Dim localT As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.GetTrasladosLocales33(_Id, _3_3)
                        If _3_3.Impuestos.Traslados.Count > 0 OrElse localT.Count > 0 Then
                            Dim _gtraslados As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, _Id, "3.3")
                            If localT IsNot Nothing Then
                                If localT.Count > 0 Then
                                    _gtraslados.AddRange(localT)
                                End If
                            End If
                            For Each TrasladoInfo As CLS_gTrasladosInfo In _gtraslados
                                CLS_gTrasladosBAL.Save(TrasladoInfo)
                            Next
                        End If

                        'COMERCIO EXTERIOR
                        If ComplementoComercioExterior IsNot Nothing Then
                            ' Only the first element of ComplementoComercioExterior is saved. At
                            ' each level the existing rows of that kind are deleted for the parent
                            ' id before the new ones are inserted.
                            If ComplementoComercioExterior.Count > 0 Then
                                Dim gComercioExteriorBAL As New CLS_gComercioExteriorBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                                ComplementoComercioExterior(0).OperacionId = _Id
                                Call gComercioExteriorBAL.DeleteComercioExterior("ComercioExterior", _Id)
                                Dim gComercioExteriorID As Integer = gComercioExteriorBAL.Save_ComercioExterior(ComplementoComercioExterior(0), _Id)

                                If gComercioExteriorID > 0 Then
                                    If ComplementoComercioExterior(0).Mercancias.Count > 0 Then
                                        Call gComercioExteriorBAL.DeleteComercioExterior("Mercancia", gComercioExteriorID)
                                        For Each _Mercancia As CLS_Mercancia In ComplementoComercioExterior(0).Mercancias
                                            _Mercancia.OperacionId = gComercioExteriorID
                                            ' Each goods line's id becomes the parent of its
                                            ' specific descriptions, and those are written only
                                            ' when this save returns an id greater than 0.
                                            Dim MercanciaID As Integer = gComercioExteriorBAL.Save_Mercancia(_Mercancia, gComercioExteriorID)

                                            If MercanciaID > 0 Then
                                                If _Mercancia.DescripcionesEspecificas.Count > 0 Then
                                                    Call gComercioExteriorBAL.DeleteComercioExterior("DescripcionEspecifica", MercanciaID)
                                                    For Each _DescripcionEspecifica As CLS_DescripcionEspecifica In _Mercancia.DescripcionesEspecificas
                                                        _DescripcionEspecifica.OperacionId = MercanciaID
                                                        gComercioExteriorBAL.Save_DescripcionEspecifica(_DescripcionEspecifica, MercanciaID)
                                                    Next
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If

                        ' The result message is set only when the master save succeeded; if it
                        ' returned 0 or less, the row is left as it was and no error is raised.
                        Row!ResultMessage = "Importado ok"
                        BitacoraInfo.IdgMaestra = _Id
                        Row!IdgMaestra = _Id
                        BitacoraInfo.Message = Row!ResultMessage
                    End If

                End If

            End If


        Catch ex As Exception
            Throw New Exception(String.Format("importar_comprobante3_3: {0}", ex.Message))
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Fills whichever ButtonEdit raised the click with the chosen folder; sender is cast with
    ''' TryCast so the handler does not depend on a fixed control.
    ''' </summary>
    Private Sub ImportXMLRecibidasEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibidasEdit.ButtonClick
        Try
            '--- folderHmtlViaBrowseDlg ---
            If FolderBrowserDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            ' After Cancel, SelectedPath keeps its earlier value, and both buttons share this
            ' dialog, so the field is only filled when the dialog returns OK.
            If FolderBrowserDialog1.SelectedPath IsNot Nothing Then
                If FolderBrowserDialog1.SelectedPath <> "" Then
                    Dim varEdit As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                    varEdit.Text = FolderBrowserDialog1.SelectedPath
                End If
            End If

        Catch ex As Exception
            ' Errors are shown with their stack trace in an information box rather than being
            ' rethrown.
            System.Windows.Forms.MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Works the same way for the other folder field and uses the same FolderBrowserDialog1.
    ''' </summary>
    Private Sub ImportXMLRecibosEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibosEdit.ButtonClick
        Try
            '--- folderHmtlViaBrowseDlg ---
            If FolderBrowserDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            If FolderBrowserDialog1.SelectedPath IsNot Nothing Then
                If FolderBrowserDialog1.SelectedPath <> "" Then
                    Dim varEdit As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                    varEdit.Text = FolderBrowserDialog1.SelectedPath
                End If
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Rechecks a document already imported: it rebuilds the master object from the row, asks
    ''' EstatusAnteSAT for its status and saves the result against the row's existing IdgMaestra.
    ''' </summary>
    Private Sub ValidarDocumento(ByVal Row As DataRow)
        '------------------------------------------
        'get the empresa object
        '------------------------------------------

        Dim CLS_CompaniaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CLS_CompaniaBAL.GetCompaniaInfo

        ' A missing company, or one with Id 0, stops the check before any XML is read.
        If CompaniaInfo Is Nothing OrElse CompaniaInfo.Id = 0 Then Throw New Exception("No tiene una empresa configurada.")

        Dim CLS_gMaestraBAL As New CLS_gMaestraBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
        Dim gMaestraInfo As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)

        If gMaestraInfo IsNot Nothing Then
            ' The ID is taken from the grid row so that the update at the end applies to the
            ' record already stored.
            gMaestraInfo.ID = Row.Item("IdgMaestra")


            ' bEstado starts as True and changes only when the status reads CANCELADO.
            Dim bEstado = True 'EstadoCFDI
            Dim bXmlClean As Boolean = False
            Dim iValidado As Integer = 0
            Dim iCancelado As Integer = 0
            Dim iError As Integer = 0

            Dim CLS_gMaestraBAL2 As New CLS_gMaestraBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            ' Create an XmlDocument

            Dim CComprobante As Xml.XmlDocument = New Xml.XmlDocument

            Dim XMLDataset = New System.Data.DataSet


            ' LoadXml throws on text that is not well-formed XML, and nothing here catches it, so
            ' the caller receives the exception.
            CComprobante.LoadXml(gMaestraInfo.XML)
            Dim CLS_IoXMLBAL As New CLS_IoXMLBAL
            Dim _ComprobanteInfo As New CLS_ComprobanteInfo
            _ComprobanteInfo.CFDXML = gMaestraInfo.XML
            CLS_IoXMLBAL.RemoveAddendaNode(_ComprobanteInfo)
            CLS_IoXMLBAL.RemoveComplementosNode(_ComprobanteInfo)

            '---------------------------------------------------

            Dim XMLStringReader As New System.IO.StringReader(_ComprobanteInfo.CFDXML)
            XMLDataset.ReadXml(XMLStringReader)

            Dim _DT_Comprobante As New DataTable
            ' Tables(0) is the first table the DataSet inferred, which is where the "total"
            ' attribute is read from.
            _DT_Comprobante = XMLDataset.Tables(0)

            ' The value stored in RFCEmisor is the document's "total" attribute, passed to
            ' EstatusAnteSAT as its third argument; CDec throws if that column is missing or not
            ' numeric.
            Dim RFCEmisor As Decimal = CDec(_DT_Comprobante.Rows(0).Item("total").ToString)
            Dim FechaEmision As Date = Nothing

            '------------------------------------------------------------------
            '   INICIO SECCION
            '   Validar en BD del documento
            '
            '------------------------------------------------------------------

            Dim GComprobante As New CLS_gComprobanteBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim GMaestra As New CLS_gMaestraBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim nEstadoCFDI = New CLS_ComprobanteBAL().EstatusAnteSAT(gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, RFCEmisor, gMaestraInfo.uuid)

            ' Only the exact strings VIGENTE and CANCELADO count as an answer; anything else goes
            ' to the else branch and nothing is saved.
            If nEstadoCFDI = "VIGENTE" Or nEstadoCFDI = "CANCELADO" Then

                bXmlClean = True

                If nEstadoCFDI = "VIGENTE" Then
                    bEstado = True
                End If
                If nEstadoCFDI = "CANCELADO" Then
                    bEstado = False
                End If

            End If

            If bXmlClean = True Then


                ' Both answers mark the record IsValid; they differ only in Cancelado and
                ' Informacion.
                If bEstado = False Then
                    iCancelado = iCancelado + 1
                    gMaestraInfo.Cancelado = True
                    gMaestraInfo.Informacion = "Cancelado"

                    gMaestraInfo.IsValid = True


                Else
                    gMaestraInfo.Cancelado = False
                    gMaestraInfo.Informacion = "Documento Válido."
                    gMaestraInfo.IsValid = True

                End If


                Dim iResult As Integer = 0
                ' The Boolean result is converted with CInt, which in VB gives 0 for False and -1
                ' for True.
                Dim bResult As Boolean = GMaestra.ActualizarFechaCambioEstatus(gMaestraInfo)
                iResult = CInt(bResult)

                If iResult > 0 Then
                End If

            Else
                ' The counters are local to this call, so they start at zero on every call.
                iError = iError + 1
            End If

            ' DoEvents lets the form process pending messages between documents when this is
            ' called in a loop.
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub

    Private Function GetDescuento33(Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante) As Decimal

        ' The header Descuento is used whenever it is non-zero; only a zero header falls back to
        ' summing the concepts.
        Dim Total As Double = Comprobante.Descuento


        If Total = 0 Then
            For i As Integer = 0 To Comprobante.Conceptos.Count - 1
                ' Concept discounts of 0 or below are not added; for example, concepts with 50, 0
                ' and 25 give 75, while a header discount of 100 returns 100 whatever the concepts
                ' hold.
                Total += If(Comprobante.Conceptos(i).Descuento > 0, Comprobante.Conceptos(i).Descuento, 0)
            Next
        End If

        GetDescuento33 = Total

    End Function

    ''' <summary>
    ''' For version 3.2 only the header discount is returned, with no fallback to the concepts.
    ''' </summary>
    Private Function GetDescuento32(Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante) As Decimal

        Dim Total As Double = Comprobante.descuento

        GetDescuento32 = Total

    End Function

End Class

End Namespace
