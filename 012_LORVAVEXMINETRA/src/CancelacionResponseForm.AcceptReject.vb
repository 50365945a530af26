' Four ribbon-click handlers for the cancellation response form act on the single selected grid
' row. Two show an XML document for the row in a viewer, and two accept or reject a pending
' cancellation request and then notify the issuer. All four share the bEnableEvents flag as a
' re-entry guard, create their own wait form, and apply the same one-data-row rule; each Finally
' block restores the flag, cursor and status text. The issuer RFC is read from a column chosen by
' TipoCancelacion and passed to ApplyProjectByRfc before any retrieval or service call. Accept and
' reject load the stored cancellation by UUID, gate on its status, ask for a reason, call
' CLS_CancelacionCFDI, notify, and reload the grid.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraGrid.Columns

Partial Public NotInheritable Class CancelacionResponseForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Shows the XML for the one selected data row in an InvoiceXmlViewerForm. The row's issuer
    ''' RFC, UUID and folio, plus the cancellation type, decide what GetSatelliteXml is asked for.
    ''' Any exception from reading cells, switching project or retrieving lands in the Catch and is
    ''' shown inside the msgErrorInesperado format.
    ''' </summary>
    Private Sub ViewCfdiXml(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Re-entry guard shared by all four handlers here. While one runs the flag is False, so a
        ' second click returns at once, before the cursor or wait form are touched.
        If Not bEnableEvents Then
            Exit Sub
        End If
        ' Cleared before the Try so that Finally always sets it back. The Exit Sub paths inside
        ' the Try also pass through Finally, so a validation message never leaves the form locked.
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        ' A new wait-form manager bound to this form is made per call and disposed in Finally.
        Dim oSplash As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, False)
        Try
            oSplash.ShowWaitForm()
            oSplash.SetWaitFormCaption(Application.ProductName)
            oSplash.SetWaitFormDescription(I.AppResMsg.GetString("msgDescargandoArchivos"))

            Me.SetProgramMessage(I.AppResMsg.GetString("msgImprimiendo"))
            '=============================================================================================
            'Validación del folio a imprimir
            '=============================================================================================
            Dim ltFolios As New List(Of Integer)
            ' GetSelectedRows returns row handles, which include group rows when a group header is
            ' selected; only data rows are kept. Selecting one group header and one invoice row,
            ' for example, leaves a single handle and the method goes on.
            For Each iFolioRow As Integer In gridView.GetSelectedRows()
                If Not gridView.IsGroupRow(iFolioRow) Then
                    ltFolios.Add(iFolioRow)
                End If
            Next
            ' The wait form is closed before each message box so the message is not hidden under
            ' it.
            If ltFolios.Count < 1 Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("ErrorNoSeHaSeleccionadoRegistros"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If ltFolios.Count > 1 Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("ErrorSoloSePermiteDescargaUnDocumentoCancelacion"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim iFolioIndex As Integer = ltFolios(0)
            ' The issuer RFC column depends on the cancellation type. A supplier's request reads the generic
            ' cancel field for RFCEmisor, and any other type reads the description of the receive
            ' field.
            Dim sEmisor As String = gridView.GetRowCellValue(iFolioIndex, If(Me.TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.RFCEmisor, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.RFCEmisor.GetDescription).ToUpper, SatelliteModule.CampoGenericoComprobantesporRecibirCampos.RFCEmisor.GetDescription.ToUpper))
            ' The column key is the upper-cased name returned by
            ' CampoGenericoComprobantesporCancelarPropiedades for the field and its description,
            ' so it has to match the grid's field name. The cell value is converted implicitly to
            ' String here and to Integer on the next line.
            Dim sUUID As String = gridView.GetRowCellValue(iFolioIndex, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.UUID, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.UUID.GetDescription).ToUpper)
            Dim iFolio As Integer = gridView.GetRowCellValue(iFolioIndex, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.Folio, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.Folio.GetDescription).ToUpper)


            ' Called with the row's issuer RFC before the configuration load and the retrieval, so
            ' whatever it sets up is in place for both.
            ApplyProjectByRfc(sEmisor)

            Dim oGralConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            ' Only the Guardata project id from the general configuration is passed. The kind
            ' argument is ValidaNet (received) for a supplier's request and Facturak (issued) for every other type.
            Dim xmlComprobante As String = SatelliteModule.GetSatelliteXml(New Dictionary(Of SatelliteModule.SatelliteKind, Integer) From {
                {SatelliteModule.SatelliteKind.Guardata, oGralConfig.IdGuardataProject}
            }, sUUID, iFolio, If(Me.TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor,
                                   SatelliteModule.SatelliteKind.ValidaNet,
                                   SatelliteModule.SatelliteKind.Facturak), True)

            ' Closed before the modal viewer opens so the wait form does not cover it.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            ' The retrieved string is wrapped in a new CLS_ComprobanteInfo with only CFDXML set.
            ' ShowDialog blocks until the viewer closes, and only then does Finally reset the flag
            ' and cursor.
            Dim fImprimir As New InvoiceXmlViewerForm(New CLS_ComprobanteInfo With {.CFDXML = xmlComprobante})
            fImprimir.StartPosition = FormStartPosition.CenterParent
            fImprimir.ShowDialog()

        Catch ex As Exception
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            MessageBox.Show(String.Format(I.AppResMsg.GetString("msgErrorInesperado"), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' Runs on every path: success, validation exits and exceptions. The visibility check
            ' makes a second close harmless when an earlier branch already closed the wait form.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            oSplash.Dispose()

            Me.SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub


    ''' <summary>
    ''' Same flow as ViewCfdiXml, including the RFC column choice and the Guardata project id, but
    ''' the string shown comes from GetCancelledAcknowledgement.
    ''' </summary>
    Private Sub ViewCfdiReport(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Dim oSplash As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, False)
        Try
            oSplash.ShowWaitForm()
            oSplash.SetWaitFormCaption(Application.ProductName)
            oSplash.SetWaitFormDescription(I.AppResMsg.GetString("msgDescargandoArchivos"))

            Me.SetProgramMessage(I.AppResMsg.GetString("msgImprimiendo"))
            '=============================================================================================
            'Validación del folio a imprimir
            '=============================================================================================
            Dim ltFolios As New List(Of Integer)
            For Each iFolioRow As Integer In gridView.GetSelectedRows()
                If Not gridView.IsGroupRow(iFolioRow) Then
                    ltFolios.Add(iFolioRow)
                End If
            Next
            If ltFolios.Count < 1 Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("ErrorNoSeHaSeleccionadoRegistros"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If ltFolios.Count > 1 Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("ErrorSoloSePermiteDescargaUnDocumentoCancelacion"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim iFolioIndex As Integer = ltFolios(0)
            Dim sEmisor As String = gridView.GetRowCellValue(iFolioIndex, If(Me.TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.RFCEmisor, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.RFCEmisor.GetDescription).ToUpper,
                SatelliteModule.CampoGenericoComprobantesporRecibirCampos.RFCEmisor.GetDescription.ToUpper))
            Dim sUUID As String = gridView.GetRowCellValue(iFolioIndex, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.UUID, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.UUID.GetDescription).ToUpper)
            Dim iFolio As Integer = gridView.GetRowCellValue(iFolioIndex, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.Folio, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.Folio.GetDescription).ToUpper)


            ApplyProjectByRfc(sEmisor)

            Dim oGralConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            ' The kind follows the same rule as in ViewCfdiXml: ValidaNet for
            ' RespuestaPendienteAProveedor, Facturak otherwise.
            Dim xmlComprobante As String = SatelliteModule.GetCancelledAcknowledgement(New Dictionary(Of SatelliteModule.SatelliteKind, Integer) From {
                {SatelliteModule.SatelliteKind.Guardata, oGralConfig.IdGuardataProject}
            }, sUUID, iFolio, If(Me.TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor,
                                   SatelliteModule.SatelliteKind.ValidaNet,
                                   SatelliteModule.SatelliteKind.Facturak), True)

            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            Dim fImprimir As New InvoiceXmlViewerForm(New CLS_ComprobanteInfo With {.CFDXML = xmlComprobante})
            fImprimir.StartPosition = FormStartPosition.CenterParent
            fImprimir.ShowDialog()

        Catch ex As Exception
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            MessageBox.Show(String.Format(I.AppResMsg.GetString("msgErrorInesperado"), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            oSplash.Dispose()

            Me.SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a pending cancellation request for the one selected row. The stored record, looked
    ''' up by the row's UUID, must exist, have status EnProceso and a non-blank issuer RFC. The user
    ''' then confirms in CancellationReasonForm, AceptarCancelacion is called, the issuer is
    ''' notified, and the grid is rebound from LoadCancellations.
    ''' </summary>
    Private Sub AcceptCancellation(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Dim oSplash As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, False)
        Try
            ' Unlike the view handlers, the wait form is not shown until the reason dialog is
            ' confirmed, so the closes before the early messages are guards only.
            Me.SetProgramMessage(Application.ProductName)
            Dim ltFolios As New List(Of Integer)
            Dim iFolioRow As Integer
            For Each iFolioRow In gridView.GetSelectedRows()
                If Not gridView.IsGroupRow(iFolioRow) Then
                    ltFolios.Add(iFolioRow)
                End If
            Next
            If ltFolios.Count < 1 Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("ErrorNoSeHaSeleccionadoRegistros"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If ltFolios.Count > 1 Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("ErrorSoloSePermiteReimprimirUnComprobante"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            iFolioRow = ltFolios(0)
            Dim iFolioIndex As Integer = iFolioRow
            Dim sEmisor As String = gridView.GetRowCellValue(iFolioRow, If(Me.TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.RFCEmisor, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.RFCEmisor.GetDescription).ToUpper, SatelliteModule.CampoGenericoComprobantesporRecibirCampos.RFCEmisor.GetDescription.ToUpper))

            ApplyProjectByRfc(sEmisor)

            Dim oGralConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            Dim oComprobanteBal As New CLS_ComprobanteBAL


            Dim oCancelacionBal As New CLS_FacturasCancelacion_BAL
            Dim infoCancelacion As New CLS_FacturasCancelacion_Info

            ' The UUID cell is read again from the same row and turned into text. A Nothing cell
            ' makes ToString throw, which the outer Catch reports with the exception text.
            Dim sUUIDKey As String = ((gridView.GetRowCellValue(ltFolios(0), SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.UUID, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.UUID.GetDescription).ToUpper))).ToString

            ' Returns Nothing when no stored cancellation matches the key, and the next check
            ' turns that into the not-found message.
            infoCancelacion = oCancelacionBal.GetCancelacionInfo(sUUIDKey)
            If infoCancelacion Is Nothing Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("msgErrCancelacionNoEncontrada"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The code continues only when the stored status equals EnProceso. Any
            ' other status stops here with the not-pending message.
            If infoCancelacion.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(String.Format(I.AppResMsg.GetString("msgErrFolioNoEstaPendienteDeCancelacion"), infoCancelacion.FolioSerie, infoCancelacion.FolioNumber, infoCancelacion.RFCEmisor), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Checked after the status gate, because the stored issuer RFC feeds both the email
            ' lookup and the confirmation text.
            If String.IsNullOrWhiteSpace(infoCancelacion.RFCEmisor) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(String.Format(I.AppResMsg.GetString("msgErrNoHuboUnaCancelacion"), infoCancelacion.UUID), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()


            ' The grid's email cell is used first. FindSupplierEmail is asked by the stored issuer
            ' RFC only when that cell is empty or whitespace.
            Dim sEmail As String = gridView.GetRowCellValue(iFolioIndex, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.EmailEmisor, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.EmailEmisor.GetDescription()).ToUpper).ToString
            If String.IsNullOrWhiteSpace(sEmail) Then
                sEmail = FindSupplierEmail(infoCancelacion.RFCEmisor)
            End If

            Dim cancelaModule As CLS_CancelacionCFDI
            Dim sMsgEspecial As String

            Dim sMsgPregunta As String = String.Format(I.AppResMsg.GetString("msgMotivoEmitirCancelarCFDI"), infoCancelacion.FolioSerie, infoCancelacion.FolioNumber, infoCancelacion.RFCEmisor)
            Dim frmMotivos = New CancellationReasonForm
            ' The email pre-fills the reason form, and frmMotivos.email is read back after the
            ' dialog closes, so an address changed there is the one notified.
            frmMotivos.email = sEmail
            frmMotivos.NotificaMensaje = sMsgPregunta
            ' Only a Yes result goes on; any other result ends the handler with no service call
            ' and no message.
            If frmMotivos.ShowDialog = DialogResult.Yes Then
                oSplash.ShowWaitForm()
                oSplash.SetWaitFormCaption(Application.ProductName)
                oSplash.SetWaitFormDescription(I.AppResMsg.GetString("msgProcesando"))
                ' The reason is converted to text, trimmed and stored on the record, so both the
                ' service call and the notification carry it.
                infoCancelacion.MotivoCancelacion = frmMotivos.razoncancelacion().ToString.Trim

                cancelaModule = New CLS_CancelacionCFDI
                ' InitializeInvoiceFunctions prepares the new CLS_CancelacionCFDI before its first
                ' call, so this order must stay.
                InitializeInvoiceFunctions(cancelaModule)
                ' This call sits outside the inner Try. If it throws, the outer Catch shows the
                ' error, no notification is sent and the grid is not reloaded.
                cancelaModule.AceptarCancelacion(
                    infoCancelacion.UUID,
                    infoCancelacion.MotivoCancelacion)

                sMsgEspecial = Nothing

                ' Notification failures are caught separately so that an accepted request is still
                ' reported as done. If the notification throws with message M, sMsgEspecial
                ' becomes M, since appending to Nothing yields just M, and the warning variant of
                ' the success message shows it.
                Try
                    infoCancelacion.EmailEmisor = frmMotivos.email
                    ' The admin address is appended after the separator constant only when a
                    ' cancellation configuration exists and its AdminEmail is non-empty; otherwise
                    ' only the form's address is used.
                    If (_cancelConfig IsNot Nothing AndAlso Not String.IsNullOrEmpty(_cancelConfig.GeneralConfig.AdminEmail)) Then
                        infoCancelacion.EmailEmisor &= Constants.cCommaBlankSpace & _cancelConfig.GeneralConfig.AdminEmail
                    End If

                    ' Acceptance passes False as the second argument and RejectCancellation passes
                    ' True; the calls otherwise match.
                    cancelaModule.NotificarRespuestaAProveedor(infoCancelacion, False, frmMotivos.razoncancelacion())
                Catch nex As Exception
                    sMsgEspecial &= nex.Message
                End Try

                ' Rebound whether or not notification failed, so the answered row's new state
                ' shows. If the reload throws, the outer Catch reports it even though the
                ' acceptance already went through.
                grdPersonas.DataSource = LoadCancellations(False)


                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                ' An empty sMsgEspecial means the notification succeeded, so the plain success
                ' message is shown.
                If String.IsNullOrWhiteSpace(sMsgEspecial) Then
                    MessageBox.Show(I.AppResMsg.GetString("msgFacturacion_ProcesoEmitirCancelacionExitoso"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(String.Format(I.AppResMsg.GetString("msgFacturacion_ProcesoEmitirCancelacionExitosoConProblema"), sMsgEspecial), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            End If

        Catch ex As Exception
            ' Here the raw exception message is shown, not the msgErrorInesperado format used by
            ' the view handlers.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            oSplash.Dispose()
            Me.SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of AcceptCancellation for rejecting a pending request, with the same selection,
    ''' lookup, EnProceso and RFC gates, email fallback and notification handling. It asks with the
    ''' msgMotivoEmitirRechazoCFDI text, calls RechazarCancelacion and passes True to
    ''' NotificarRespuestaAProveedor.
    ''' </summary>
    Private Sub RejectCancellation(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If Not bEnableEvents Then
            Exit Sub
        End If
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Dim oSplash As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, False)
        Try
            ' The status text shows the processing message, whereas AcceptCancellation shows the
            ' product name. The wait form again stays hidden until the reason is confirmed.
            Me.SetProgramMessage(I.AppResMsg.GetString("msgProcesando"))
            Dim ltFolios As New List(Of Integer)
            Dim iFolioRow As Integer
            For Each iFolioRow In gridView.GetSelectedRows()
                If Not gridView.IsGroupRow(iFolioRow) Then
                    ltFolios.Add(iFolioRow)
                End If
            Next
            If ltFolios.Count < 1 Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("ErrorNoSeHaSeleccionadoRegistros"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If ltFolios.Count > 1 Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("ErrorSoloSePermiteReimprimirUnComprobante"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            iFolioRow = ltFolios(0)
            Dim iFolioIndex As Integer = iFolioRow
            Dim sEmisor As String = gridView.GetRowCellValue(iFolioRow, If(Me.TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.RFCEmisor, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.RFCEmisor.GetDescription).ToUpper, SatelliteModule.CampoGenericoComprobantesporRecibirCampos.RFCEmisor.GetDescription.ToUpper))

            ApplyProjectByRfc(sEmisor)

            Dim oGralConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            Dim oComprobanteBal As New CLS_ComprobanteBAL


            Dim oCancelacionBal As New CLS_FacturasCancelacion_BAL
            Dim infoCancelacion As New CLS_FacturasCancelacion_Info

            Dim sUUIDKey As String = ((gridView.GetRowCellValue(ltFolios(0), SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.UUID, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.UUID.GetDescription).ToUpper))).ToString

            infoCancelacion = oCancelacionBal.GetCancelacionInfo(sUUIDKey)
            If infoCancelacion Is Nothing Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(I.AppResMsg.GetString("msgErrCancelacionNoEncontrada"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The same status gate as acceptance. Only records whose status equals
            ' EnProceso go on.
            If infoCancelacion.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(String.Format(I.AppResMsg.GetString("msgErrFolioNoEstaPendienteDeCancelacion"), infoCancelacion.FolioSerie, infoCancelacion.FolioNumber, infoCancelacion.RFCEmisor), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If String.IsNullOrWhiteSpace(infoCancelacion.RFCEmisor) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(String.Format(I.AppResMsg.GetString("msgErrNoHuboUnaCancelacion"), infoCancelacion.UUID), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Same fallback as acceptance: the grid cell first, then FindSupplierEmail by the
            ' stored issuer RFC.
            Dim sEmail As String = gridView.GetRowCellValue(iFolioIndex, SatelliteModule.CampoGenericoComprobantesporCancelarPropiedades(SatelliteModule.CampoGenericoComprobantesporCancelarCampos.EmailEmisor, SatelliteModule.CampoGenericoComprobantesporCancelarCampos.EmailEmisor.GetDescription()).ToUpper).ToString
            If String.IsNullOrWhiteSpace(sEmail) Then
                sEmail = FindSupplierEmail(infoCancelacion.RFCEmisor)
            End If

            Dim cancelaModule As CLS_CancelacionCFDI
            Dim sMsgEspecial As String

            Dim sMsgPregunta As String = String.Format(I.AppResMsg.GetString("msgMotivoEmitirRechazoCFDI"), infoCancelacion.FolioSerie, infoCancelacion.FolioNumber, infoCancelacion.RFCEmisor)
            Dim frmMotivos = New CancellationReasonForm
            frmMotivos.email = sEmail
            frmMotivos.NotificaMensaje = sMsgPregunta
            ' Only Yes continues; dismissing the dialog leaves the stored record and the grid
            ' unchanged.
            If frmMotivos.ShowDialog = DialogResult.Yes Then
                oSplash.ShowWaitForm()
                oSplash.SetWaitFormCaption(Application.ProductName)
                oSplash.SetWaitFormDescription(I.AppResMsg.GetString("msgProcesando"))
                infoCancelacion.MotivoCancelacion = frmMotivos.razoncancelacion().ToString.Trim

                cancelaModule = New CLS_CancelacionCFDI
                InitializeInvoiceFunctions(cancelaModule)
                ' A failure here goes to the outer Catch, which skips both the notification and
                ' the grid reload.
                cancelaModule.RechazarCancelacion(
                    infoCancelacion.UUID,
                    infoCancelacion.MotivoCancelacion)

                ' Reset before the notification Try so that the message chosen below reflects only
                ' this call's notification result.
                sMsgEspecial = Nothing

                Try
                    infoCancelacion.EmailEmisor = frmMotivos.email
                    If (_cancelConfig IsNot Nothing AndAlso Not String.IsNullOrEmpty(_cancelConfig.GeneralConfig.AdminEmail)) Then
                        infoCancelacion.EmailEmisor &= Constants.cCommaBlankSpace & _cancelConfig.GeneralConfig.AdminEmail
                    End If

                    cancelaModule.NotificarRespuestaAProveedor(infoCancelacion, True, frmMotivos.razoncancelacion())
                Catch nex As Exception
                    sMsgEspecial &= nex.Message
                End Try

                ' Reloaded after the rejection call, whatever the notification outcome.
                grdPersonas.DataSource = LoadCancellations(False)

                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                If String.IsNullOrWhiteSpace(sMsgEspecial) Then
                    MessageBox.Show(I.AppResMsg.GetString("msgFacturacion_ProcesoEmitirCancelacionExitoso"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(String.Format(I.AppResMsg.GetString("msgFacturacion_ProcesoEmitirCancelacionExitosoConProblema"), sMsgEspecial), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            End If

        Catch ex As Exception
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            oSplash.Dispose()
            Me.SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            ' Restored last, so no handler can start until the cursor, status text and wait form
            ' are back to rest.
            bEnableEvents = True
        End Try
    End Sub

End Class
