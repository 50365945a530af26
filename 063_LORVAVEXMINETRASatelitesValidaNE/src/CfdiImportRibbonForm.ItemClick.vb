' Ribbon button handlers for a grid of issued vouchers. The query handler fills the grid, and the
' other handlers act on either the check-mark selection or the focused row. The query handler
' loads vouchers for a date range into _detailTable and drops rows matched by a UUID lookup. It
' then builds a child table _comprobanteTable keyed by XMLUUID and binds the parent through a
' sorted DataView. The other handlers read Id, ComprobanteBookId, XMLUUID and similar columns from
' that view. Most handlers use the shared bEnableEvents flag as a re-entrancy guard and restore
' it, the cursor and the status message in Finally; cancellation and export end by clicking
' tsbRequery.
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports DevExpress.XtraGrid.Views.Base
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports DevExpress.XtraGrid.Views.Grid

Partial Public NotInheritable Class CfdiImportRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Cancels the single checked voucher: it validates the selection, reloads the voucher by Id
    ''' and ComprobanteBookId, asks for confirmation and calls CancelaComprobante. If the BAL then
    ''' reports a cancelled document and the configuration enables automatic sending, it repeats the
    ''' cancellation against the Guardata project database. The Finally clears the selection and
    ''' requeries whatever the outcome.
    ''' </summary>
    Private Sub tsbtnOculta_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles tsbtnOculta.ItemClick
        Try
            Dim auxiliar As Boolean = False
            Dim IdComprobanteBook As Integer
            Dim IdComprobante As Integer

            Me.Cursor = Cursors.Default
            Dim objComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
            ' Exactly one checked row is required. With two or more, the selection is cleared so
            ' the user starts over, and both zero and many return before any database call.
            If _checkMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No hay nada seleccionado", "Control de errores")
                Return
            ElseIf _checkMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Solo se permite un [{0}] para cancelar.", "comprobante"), "Control de errores", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _checkMarksSelection.ClearSelection()
                Return
            End If
            ' Row 0 of the check selection is the only selected row here. A DBNull in Id or
            ' ComprobanteBookId makes CInt throw, which lands in the outer Catch.
            IdComprobante = CInt(CType(_checkMarksSelection.GetSelectedRow(0), DataRowView)("Id"))
            IdComprobanteBook = CInt(CType(_checkMarksSelection.GetSelectedRow(0), DataRowView)("ComprobanteBookId"))
            Dim UUID As String = CType(_checkMarksSelection.GetSelectedRow(0), DataRowView)("XMLUUID").ToString()
            Dim objComprobanteInfo As New CLS_ComprobanteInfo
            With objComprobanteInfo
                .Id = IdComprobante
                .ComprobanteBookId = IdComprobanteBook
            End With
            With objComprobanteBAL
                ' GetComprobante returns a populated info object that replaces the key-only one,
                ' so FolioSeries, FolioNumber and IsCancelled below come from the BAL, not from
                ' the grid.
                objComprobanteInfo = .GetComprobante(objComprobanteInfo)
            End With
            Dim result As DialogResult = MessageBox.Show(String.Format("¿Está Usted seguro de marcar como cancelado el [" & "comprobante" & "] de Serie/Folio [" & objComprobanteInfo.FolioSeries & "/" & objComprobanteInfo.FolioNumber & ("]?" & vbCrLf & vbCrLf & "Esta acción no se podrá revertir."), _checkMarksSelection.SelectedCount), "Control de procesos", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = Windows.Forms.DialogResult.Yes Then
                ' An already cancelled voucher is only reported, so auxiliar stays False and no
                ' success message appears.
                If objComprobanteInfo.IsCancelled = True Then
                    MessageBox.Show("El [" & "comprobante" & "] con Serie/Folio [" & objComprobanteInfo.FolioSeries & "/" & objComprobanteInfo.FolioNumber & "] ya está cancelado anteriormente, no reaplique la cancelación.", "Control de errores", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' A positive return from CancelaComprobante counts as success. Only then is
                    ' the grid row's Cancelado set to 1, so the view shows the change before the
                    ' requery.
                    If objComprobanteBAL.CancelaComprobante(objComprobanteInfo, False) > 0 Then
                        CType(_checkMarksSelection.GetSelectedRow(0), DataRowView)("Cancelado") = 1
                        auxiliar = True
                    End If
                End If
                If auxiliar Then
                    MessageBox.Show("El documento se canceló satisfactoriamente en el folio fiscal y en e-book.", "eBook", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            Dim objGeneralConfigurationBAL As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
            Dim obEntityLocal As CLS_GeneralConfigInfo = objGeneralConfigurationBAL.LoadGeneralConfiguracion()
            ' Guardata propagation depends on three things: the BAL's CanceloDocumento value (read
            ' after the confirmation branch), a configured project id above zero, and the
            ' automatic-sending switch. A Nothing configuration skips it.
            If CBool(objComprobanteBAL.CanceloDocumento) Then
                If obEntityLocal IsNot Nothing AndAlso obEntityLocal.IdGuardataProject > 0 AndAlso obEntityLocal.IsAutomaticSending2Guardata Then
                    ' The license service proxy is activated first. It is then the fallback source
                    ' when the local system has no project for the configured id.
                    Dim objLic As New CLS_LicenseServiceProxy
                    With objLic
                        Call .LicenseServiceActive()
                    End With

                    Dim obProjectLocal As CLS_ProjectInfo = New CLS_Project().GetProjectFromSys(obEntityLocal.IdGuardataProject)
                    If obProjectLocal Is Nothing Then
                        obProjectLocal = objLic.GetProject(obEntityLocal.IdGuardataProject)
                    End If

                    ' This connection string, built from the project's e-book server, user,
                    ' password and database, is used for StartCancelacion and for the gMaestra
                    ' lookup and save. If both lookups return Nothing, obProjectLocal is Nothing
                    ' and this line throws into the outer Catch.
                    Dim strConnectionStringLocal As String = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(obProjectLocal.EbookServer, obProjectLocal.EbookUser, obProjectLocal.EbookPassword, obProjectLocal.EbookDatabase)
                    Dim obInterface2Guardata As New Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore
                    Dim obInterface2GuardataInvoice As New eFacturasWinForms.CLS_Interface2Guardata
                    ' x is passed to StartCancelacion as its last argument. lastResult counts
                    ' selected rows with a blank UUID, which skip the Guardata step.
                    Dim x As Integer = 0
                    Dim resultados As Collections.Hashtable
                    Dim lastResult As Object = 0
                    ' After the single-selection check this loop covers the one checked row. Each
                    ' row has its own Try, so a Guardata failure is shown here and does not reach
                    ' the outer Catch.
                    For i As Integer = 0 To _checkMarksSelection.SelectedCount - 1
                        If Not String.IsNullOrEmpty(CType(_checkMarksSelection.GetSelectedRow(i), DataRowView)("XMLUUID").ToString.Trim) Then
                            Try
                                ' StartCancelacion returns a Hashtable of failures; Nothing or an
                                ' empty table is treated as success throughout the rest of this
                                ' block.
                                resultados = obInterface2GuardataInvoice.StartCancelacion(CStr(CType(_checkMarksSelection.GetSelectedRow(i), DataRowView)("XMLUUID")), strConnectionStringLocal, gvComprobantes, "", x)
                                Dim objgMaestraBAL_Local As New Business.CLS_gMaestraBAL
                                Dim objgMaestraInfo_Local As New CLS_gMaestraInfo
                                ' The gMaestra record is marked invalid and cancelled only when
                                ' StartCancelacion reported no failure.
                                objgMaestraInfo_Local = objgMaestraBAL_Local.GetEntityObjectsByUUID(CStr(CType(_checkMarksSelection.GetSelectedRow(i), DataRowView)("XMLUUID")), strConnectionStringLocal)
                                If objgMaestraInfo_Local IsNot Nothing AndAlso (resultados Is Nothing OrElse resultados.Keys.Count = 0) Then
                                    ' An ID of zero or less counts as no gMaestra record, so
                                    ' nothing is saved or logged.
                                    If objgMaestraInfo_Local.ID > 0 Then

                                        objgMaestraInfo_Local.IsValid = False
                                        objgMaestraInfo_Local.Cancelado = True
                                        objgMaestraInfo_Local.Informacion = ""
                                        ' The record is saved with Informacion cleared, and a log
                                        ' entry is pushed with the record's Serie, Folio and
                                        ' Origen.
                                        objgMaestraBAL_Local.Save(objgMaestraInfo_Local, Nothing, Nothing, strConnectionStringLocal)
                                        Business.CLS_BitacoraBAL.PushBitacora("Cancelación del comprobante", String.Format("Cancelación booleana correcta en tabla gMaestra por folio [{0}] y serie [{1}].", objgMaestraInfo_Local.Serie, objgMaestraInfo_Local.Folio), String.Empty, 0, CLS_SeguridadBAL.eProcess.Factura, objgMaestraInfo_Local.Origen, String.Empty)
                                    End If
                                End If
                                If resultados IsNot Nothing AndAlso resultados.Keys.Count > 0 Then
                                    Dim faildProcessMessage As String

                                    ' Only the first failure is surfaced: its value becomes the
                                    ' exception message, and the inner Catch shows it and moves on
                                    ' to the next selected row.
                                    For Each faildProcessMessage In resultados.Keys
                                        Throw New Exception(CStr(resultados(faildProcessMessage)))
                                    Next
                                Else
                                    ' GuardataEnvio is set to 1 only on success. DoEvents lets the
                                    ' grid repaint before the next row.
                                    CType(_checkMarksSelection.GetSelectedRow(i), DataRowView)("GuardataEnvio") = 1
                                    System.Windows.Forms.Application.DoEvents()
                                End If
                            Catch ex As Exception
                                MessageBox.Show(ex.Message, "eBook", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End Try
                        Else
                            lastResult += 1
                        End If
                    Next

                End If
            End If

        Catch ex As Exception
            Call MessageBox.Show(ex.Message & "")
        Finally
            ' This cleanup also runs on the early returns for a bad selection. PerformClick raises
            ' tsbRequery's click, so its reload runs after every outcome.
            _checkMarksSelection.ClearSelection()
            Call SetProgramMessage(String.Empty)
            bEnableEvents = True
            Me.Cursor = Cursors.Default
            Call tsbRequery.PerformClick()
        End Try
    End Sub

    ''' <summary>
    ''' Opens a modal dialog with CFDDirection set to Emisor and its ImportDirectionComboBoxEdit
    ''' made read-only so the direction cannot change, then requeries after the dialog closes.
    ''' </summary>
    Private Sub btnExportXML_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' bEnableEvents blocks a second click while this handler runs. It is set back to True in
        ' Finally even when the dialog throws.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Using frm As New eFacturasWinForms.xFEC610014
                frm.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.Emisor
                frm.ImportDirectionComboBoxEdit.Properties.ReadOnly = True
                frm.ShowDialog()
                Call tsbRequery.PerformClick()
            End Using
        Catch ex As Exception
            Call MessageBox.Show(String.Format("No se pudo comprobar el estado del procesamiento del CFD: [{0}].", ex.Message))
        Finally
            Call SetProgramMessage(String.Empty)
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Previews the focused grid row, not the check-marked ones. Nothing happens when the grid is
    ''' empty or has no focused row.
    ''' </summary>
    Private Sub btnImprimir_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Try
            If gvComprobantes.RowCount > 0 AndAlso gvComprobantes.GetFocusedRow IsNot Nothing Then
                Dim FacturaId As Integer, ComprobanteBookId As Integer
                FacturaId = CInt(CType(gvComprobantes.GetFocusedRow, Data.DataRowView)("Id"))
                ComprobanteBookId = CInt(CType(gvComprobantes.GetFocusedRow, Data.DataRowView)("ComprobanteBookId"))

                Dim sFolioFactura As String = "Comprobante"

                Dim oComprobante As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim obEntity As New CLS_ComprobanteInfo
                obEntity.Id = FacturaId
                obEntity.ComprobanteBookId = ComprobanteBookId
                ' The voucher is reloaded by Id and ComprobanteBookId. Its FolioSeries is then
                ' overwritten with the fixed text "Comprobante" before it goes to the preview
                ' selector.
                obEntity = oComprobante.GetComprobante(obEntity)
                obEntity.FolioSeries = sFolioFactura

                Call eFacturasWinForms.CLS_FacturaPreview.ShowPreviewSelector(obEntity, 0)
            End If

        Catch ex As Exception
            Call MessageBox.Show(String.Format("No se pudo comprobar el estado del procesamiento del CFD: [{0}].", ex.Message))

        Finally
            Call SetProgramMessage(String.Empty)
            bEnableEvents = True
            Me.Cursor = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid's master-detail data for the chosen dates and lookup filter. Unlike the
    ''' other handlers, it neither checks nor sets bEnableEvents, and any exception is reported as a
    ''' query failure.
    ''' </summary>
    Private Sub btnConsultar_ItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim objComprobantebal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
            objComprobantebal.ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString

            ' Empty date editors are filled in place, so they show the defaults actually used: the
            ' fixed start date in code for the lower bound and the current moment for the upper
            ' one.
            If (fltFechaDe.EditValue Is Nothing) Then
                fltFechaDe.DateTime = #1/1/2000#
            End If
            If (fltFechaA.EditValue Is Nothing) Then
                fltFechaA.DateTime = Date.Now
            End If

            ' A range whose start is after its end stops the handler before anything is loaded.
            If fltFechaDe.DateTime > fltFechaA.DateTime Then
                MessageBox.Show("Fecha de Inicio no puede ser mayor que el de la fecha de Vencimiento")
                Exit Sub
            End If

            With objComprobantebal
                .GetReporteFacRec(1)
                ' The upper bound passed is the day after fltFechaA as a short date, so the whole
                ' end day is included; an end value of 15:00 on some day becomes midnight of the
                ' next day. The filter value is the first column of the lookup's selected row, and
                ' with no selected row this throws into the Catch.
                _detailTable = .GetComprobantesTable3("", fltFechaDe.DateTime.ToShortDateString(), fltFechaA.DateTime.AddDays(1).ToShortDateString(), CStr(lkeFiltro.GetSelectedDataRow()(0)))
            End With
            Dim ComprobantesRemovidos As New List(Of Data.DataRow)
            Dim UUIDs As String = String.Empty
            If Not _detailTable Is Nothing Then

                ' Cancelled rows are set aside and their UUIDs left out. Every other row adds one
                ' comma-separated item, so rows with UUIDs A and B give "{UUID:'A'},{UUID:'B'}".
                ' With no uncancelled rows, UUIDs stays empty.
                For Each obDataRow As Data.DataRow In _detailTable.Rows
                    ' Cancelado is compared through ToString, so a Boolean True matches while
                    ' False or DBNull does not.
                    If obDataRow("Cancelado").ToString() = "True" Then
                        ComprobantesRemovidos.Add(obDataRow)
                    Else
                        If UUIDs = String.Empty Then
                            UUIDs = String.Format("{{UUID:'{0}'}}", obDataRow("XMLUUID").ToString())
                        Else
                            UUIDs += String.Format(",{{UUID:'{0}'}}", obDataRow("XMLUUID").ToString())
                        End If
                    End If

                Next

                Dim objRecepcionPagosBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL()
                ' The returned rows are matched against the voucher table below by their UUID
                ' column.
                Dim registrosDTSolicitud As DataTable = objRecepcionPagosBAL.GetComprobantesByUUIDs(UUIDs, CLS_ComprobanteInfo.eCFDDirection.Emisor)

                ' The view is built before rows are deleted. Under the default row-state filter,
                ' rows deleted below drop out of the view too.
                Dim dv As Data.DataView = New Data.DataView(_detailTable)
                dv.Sort = "Serie,Folio"
                If GetRowFilter() <> String.Empty Then dv.RowFilter = String.Format("{0}", GetRowFilter())

                ' Iterating backwards keeps indexes valid if Delete removes a newly added row
                ' outright; loaded rows are only marked Deleted. Each voucher whose XMLUUID equals
                ' a returned UUID is deleted once, and the inner loop exits on the first match.
                For idx As Integer = _detailTable.Rows.Count() - 1 To 0 Step -1
                    Dim obDataRow As Data.DataRow = _detailTable.Rows(idx)
                    For Each obDataRowCanceled As Data.DataRow In registrosDTSolicitud.Rows
                        'Buscamos el UUID del registro
                        If obDataRow("XMLUUID").ToString() = obDataRowCanceled("UUID").ToString() Then
                            obDataRow.Delete()
                            Exit For
                        End If
                    Next
                Next

                ' _comprobanteTable and registrosDTSolicitud are the same table object, so rows
                ' added to one appear in the other.
                _comprobanteTable = registrosDTSolicitud
                For Each obDataRowCanceled As Data.DataRow In registrosDTSolicitud.Rows
                    ' DataTable.Select skips rows deleted above. So only remaining vouchers whose
                    ' XMLUUID matches a returned row's XMLUUID get GuardataEnvio set to True.
                    Dim objDataRowCancelations() As Data.DataRow = _detailTable.Select(String.Format("XMLUUID ='{0}'", obDataRowCanceled("XMLUUID")))
                    If (objDataRowCancelations.Length > 0) Then
                        For Each obDataRowCanceled_I As Data.DataRow In objDataRowCancelations
                            obDataRowCanceled_I("GuardataEnvio") = True
                        Next
                    End If
                Next
                ' When the lookup returned a table with no columns, the schema is created here.
                ' NewRow, Select and the XMLUUID relation below all need these columns.
                If _comprobanteTable.Columns.Count = 0 Then
                    _comprobanteTable.Columns.Add("XMLUUID", Type.GetType("System.String"))
                    _comprobanteTable.Columns.Add("Serie", Type.GetType("System.String"))
                    _comprobanteTable.Columns.Add("Folio", Type.GetType("System.String"))
                    _comprobanteTable.Columns.Add("ImporteTotal", Type.GetType("System.Decimal"))
                    _comprobanteTable.Columns.Add("Moneda", Type.GetType("System.String"))
                    _comprobanteTable.Columns.Add("FolioFiscal", Type.GetType("System.String"))
                    _comprobanteTable.Columns.Add("Cancelado", Type.GetType("System.Boolean"))
                    _comprobanteTable.Columns.Add("Entidad", Type.GetType("System.String"))
                    _comprobanteTable.Columns.Add("FechaEmision", Type.GetType("System.String"))
                End If

                ' This fragment begins with "and" and is passed to GetDBTable as the filter for
                ' the gMaestra read. It uses the same date range with the next-day upper bound and
                ' keeps only rows with Destroy = 0.
                Dim sRFCProveedor2 As String = "and FechaEmision BETWEEN '{0}' AND '{1}' AND Destroy = 0"

                Dim xxFilter2 As String = String.Format(sRFCProveedor2, fltFechaDe.DateTime.ToShortDateString, fltFechaA.DateTime.AddDays(1).ToShortDateString)

                Dim objDataTable2 As DataTable = objComprobantebal.GetDBTable("gMaestra", "XMLUUID", xxFilter2)

                ' Each gMaestra UUID with no detail row yet but a remaining voucher row gets a new
                ' detail row. It copies XMLUUID, FolioFiscal and Entidad and is marked not
                ' cancelled; its other columns stay null.
                For Each objDataRow As Data.DataRow In objDataTable2.Rows

                    Dim dataRowResults As Data.DataRow() = _comprobanteTable.Select(String.Format("XMLUUID ='{0}'", objDataRow("XMLUUID")))
                    If dataRowResults Is Nothing OrElse dataRowResults.Length <= 0 Then
                        Dim objDataRowDB As Data.DataRow() = _detailTable.Select(String.Format("XMLUUID ='{0}'", objDataRow("XMLUUID")))
                        If Not objDataRowDB Is Nothing AndAlso objDataRowDB.Length > 0 Then
                            Dim obData As Data.DataRow = _comprobanteTable.NewRow()
                            obData("XMLUUID") = objDataRowDB(0)("XMLUUID")
                            obData("FolioFiscal") = objDataRowDB(0)("FolioFiscal")
                            obData("Entidad") = objDataRowDB(0)("Entidad")
                            obData("Cancelado") = False
                            _comprobanteTable.Rows.Add(obData)
                        End If
                    End If
                Next

                Dim Relac As Object
                ' Both tables join one DataSet so the relation can link them. Tables.Add throws if
                ' a table already belongs to another DataSet, and the Catch would then report it.
                Dim DS As New Data.DataSet("DS")
                _detailTable.TableName = "Facturas"
                _comprobanteTable.TableName = "Detalles"
                DS.Tables.Add(_detailTable)
                DS.Tables.Add(_comprobanteTable)

                ' Passing False for createConstraints lets detail rows exist without a matching
                ' voucher and lets vouchers share a UUID, without raising constraint errors.
                Relac = New Data.DataRelation("Facturas_Detalles", _detailTable.Columns("XMLUUID"), _comprobanteTable.Columns("XMLUUID"), False)
                DS.Relations.Add(CType(Relac, Data.DataRelation))
                gvComprobantes.BestFitColumns()
                gvDetalles.OptionsMenu.ShowAutoFilterRowItem = False
                gvDetalles.OptionsView.ShowAutoFilterRow = True
                ' The grid is bound to the sorted, filtered view rather than to the table, so
                ' deleted rows stay hidden.
                gcComprobantes.DataSource = dv
                If Not IsNothing(gcComprobantes.DataSource) Then
                    Me.tsbtnOculta.Enabled = True
                Else
                    Me.tsbtnOculta.Enabled = False
                End If
            Else
                MessageBox.Show("No se encontraron registros.", "Mensajes del sistema", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo ejecutar la consulta de los comprobantes almacenados: [{0}]", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Passes the focused voucher to LaunchExternalTool as one comma-joined string with eight
    ''' positional fields, in this order: login, password, the fixed text ReceiptUpper, RFC, UUID,
    ''' fiscal folio, issue date and total.
    ''' </summary>
    Private Sub tsbFacturakSend2Guardata_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            If gvComprobantes.RowCount > 0 AndAlso gvComprobantes.GetFocusedRow IsNot Nothing Then
                Dim RFC As String = CType(gvComprobantes.GetFocusedRow, Data.DataRowView)("XMLrfc").ToString()
                Dim Folio As String = CType(gvComprobantes.GetFocusedRow, Data.DataRowView)("FolioFiscal").ToString()
                Dim UUID As String = CType(gvComprobantes.GetFocusedRow, Data.DataRowView)("XMLUUID").ToString()
                Dim XMLDate As String = CType(gvComprobantes.GetFocusedRow, Data.DataRowView)("FechaEmision").ToString()
                Dim Importe As String = CType(gvComprobantes.GetFocusedRow, Data.DataRowView)("ImporteTotal").ToString()
                SetProgramMessage("Sending Recibo...")
                Dim strComandoImportacion As String = "ExternalComandExecute"
                Dim strParameterImportation As String = String.Format("{0},{1},{2},{3},{4},{5},{6},{7}", LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Password, "ReceiptUpper", RFC, UUID, Folio, XMLDate, Importe)

                Call LaunchExternalTool(strComandoImportacion, strParameterImportation)

            End If

        Catch ex As Exception
            Call MessageBox.Show(String.Format("No se pudo comprobar la cola de procesamientos de los comprobantes enviados a Guardata: [{0}].", ex.Message))
        Finally
            Call SetProgramMessage(String.Empty)
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Hands the whole check-mark selection to _invoiceService.ExportXML and shows a status message
    ''' while it runs; Finally restores the cursor, the message and bEnableEvents.
    ''' </summary>
    Private Sub btnEnviarCorreo_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Try
            Call SetProgramMessage("Generando expediente...")
            _invoiceService.ExportXML(_checkMarksSelection)
        Catch ex As Exception
            Call MessageBox.Show(String.Format("No se pudo consultar el comprobante seleccionado de los comprobantes almacenados: [{0}].", ex.Message))
        Finally
            Call SetProgramMessage(String.Empty)
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
