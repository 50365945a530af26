' This partial class handles the buttons for a grid of cancellation rows. Two handlers show one
' row's XML or its cancellation acknowledgement in a viewer dialog. The other two accept or reject
' a pending cancellation request and then notify the supplier. All four handlers follow the same
' path: guard on the shared bEnableEvents flag, show a wait cursor, collect the selected non-group
' rows, require exactly one, read that row's cells by upper-cased column name, call SelectProject
' with its UUID, then do their own work. Each handler's Finally block disposes the splash, clears
' the status message, restores the cursor and sets bEnableEvents back to True.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Core.ProjectError
Imports LORVAVEX.MINETRA.CoreFoundation.Core
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.Utilities
Imports LORVAVEX.MINETRA.CoreFoundation.Utilities.ModuleConstants
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.CoreFoundation.Core.SysGlobal

Partial Public NotInheritable Class CancellationForm
    Inherits eBookGeneralRibbonForm

#Region "Membres de l'organisation"
#End Region

#Region "Contrôle"
    ''' <summary>
    ''' EVENTO CLICK DE LOS DOS BOTONES PARA CONSULTAR LA FACTURA
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PreviewInvoiceXml(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' bEnableEvents is a re-entrancy guard shared by all four handlers. A click that arrives
        ' while any handler is running returns here at once. Because the flag is reset only in
        ' Finally, every exit path re-enables events, including the early Exit Sub taken on a
        ' selection error.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        ' The splash manager is created outside the Try so that both Catch and Finally can close
        ' and dispose it. Here the wait form is shown at once, unlike the accept and reject
        ' handlers, which show it only after the reason dialog is confirmed.
        Dim oSplash As New SplashScreenManager(Me, GetType(WaitForm1), True, False)

        Try
            oSplash.ShowWaitForm()
            oSplash.SetWaitFormCaption(StringsCancelaNETWinExe.WMBanner)
            oSplash.SetWaitFormDescription(StringsCancelaNETWinExe.LBLCancelancdoCFDI)

            SetProgramMessage("Leyendo CFDs...")

            ' Se obtiene la factura seleccionada
            Dim selectedsIDs As List(Of Integer)
            selectedsIDs = New List(Of Integer)
            ' Group rows are skipped, so only data row handles are counted. A selection made only
            ' of group headers is treated as no selection.
            For Each aRowHandle As Integer In GridView1.GetSelectedRows()
                If Not GridView1.IsGroupRow(aRowHandle) Then selectedsIDs.Add(aRowHandle)
            Next

            'Si en selectedsIDs no hay ningún elemento...
            If (selectedsIDs.Count <= 0) Then
                ' The wait form is closed before the MessageBox so the message is not left behind
                ' the splash. Exit Sub still runs the Finally block.
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("Debe seleccionar un comprobante.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Si en selectedsIDs hay más de un elemento...
            If (selectedsIDs.Count > 1) Then
                ' Exactly one data row must be selected, because the cells below are read from the
                ' first handle only.
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("Solo debe seleccionar un comprobante para poder ver el comprobante.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK,
                 MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Se obtienen los datos necesarios
            Dim selectedRowHandle As Integer = selectedsIDs(0)
            ' The UUID column depends on the cancellation type. For RespuestaPendienteAProveedor
            ' the UUID column is read; for any other type the UUID_Timbrado_Por_Sat column is
            ' read. Both names are upper-cased to match the grid's field names.
            Dim _UUID As String = GridView1.GetRowCellValue(selectedRowHandle, If(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, StringsCancelaNETWinExe.UUID.ToUpper(), StringsCancelaNETWinExe.UUID_Timbrado_Por_Sat.ToUpper()))
            Dim _RFC As String = GridView1.GetRowCellValue(selectedRowHandle, StringsCancelaNETWinExe.RFCProveedor.ToUpper())
            ' The cell value is converted implicitly to Integer. A DBNull or non-numeric cell
            ' throws here, and the Catch block reports it as an XML query error.
            Dim _IdGuadata As Integer = GridView1.GetRowCellValue(selectedRowHandle, StringsCancelaNETWinExe.IDGuardata.ToUpper())


            ' SelectProject runs with the row's UUID before the configuration is loaded and the
            ' XML is requested. All four handlers keep this same order.
            SelectProject(_UUID)

            ' The general configuration supplies IdGuardataProject, which is passed below as the
            ' Guardata entry of the satellite dictionary.
            Dim _generalConfig As CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion

            ' The source kind follows the same type test as the UUID column: ValidaNet for
            ' RespuestaPendienteAProveedor, Facturak otherwise. The row's RFC and IdGuardata
            ' identify the document to fetch.
            Dim cadenaXML As String = SatelliteModule.GetSatelliteXml(New Dictionary(Of SatelliteModule.SatelliteKind, Integer) From {{SatelliteModule.SatelliteKind.Guardata, _generalConfig.IdGuardataProject}}, _RFC, _IdGuadata, If(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, SatelliteModule.SatelliteKind.ValidaNet, SatelliteModule.SatelliteKind.Facturak), True)

            ' The splash is closed before the modal viewer opens, so it does not sit over the
            ' dialog.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()

            'Se crea un objeto de InvoiceXmlViewerForm y se muestran los datos del cfdi 
            Dim _comprobante As New CLS_ComprobanteInfo With {.CFDXML = cadenaXML}
            ' The viewer gets a new CLS_ComprobanteInfo in which only CFDXML is set, holding the
            ' fetched string.
            Dim oInvoiceViewer As New InvoiceXmlViewerForm(_comprobante)
            oInvoiceViewer.StartPosition = FormStartPosition.CenterParent
            ' ShowDialog blocks until the viewer closes. Until then bEnableEvents stays False, so
            ' the other buttons do nothing.
            oInvoiceViewer.ShowDialog()

        Catch ex As Exception
            ' Any failure lands here: reading cells, selecting the project, loading configuration
            ' or fetching the XML. The exception text is appended to the message.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            MessageBox.Show(String.Format("Error al consultar el XML.: {0}", ex.Message), StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' Each close is guarded by IsSplashFormVisible, so this close is skipped when an
            ' earlier branch already closed the form.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            oSplash.Dispose()
            MyBase.SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as PreviewInvoiceXml, with the same selection rules, UUID column choice and source
    ''' kind. It differs only in the splash text, the messages, and calling
    ''' GetCancelledAcknowledgement instead of GetSatelliteXml.
    ''' </summary>
    Private Sub PreviewInvoiceXmlAlternate(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Dim oSplash As New SplashScreenManager(Me, GetType(WaitForm1), True, False)

        Try
            oSplash.ShowWaitForm()
            oSplash.SetWaitFormCaption(StringsCancelaNETWinExe.WMBanner)
            oSplash.SetWaitFormDescription(StringsCancelaNETWinExe.LBLDescargandoAcuse)

            SetProgramMessage("Leyendo CFDs...")

            ' Se obtiene la factura seleccionada
            Dim selectedsIDs As List(Of Integer)
            selectedsIDs = New List(Of Integer)
            For Each aRowHandle As Integer In GridView1.GetSelectedRows()
                ' Group rows are excluded exactly as in the XML preview.
                If Not GridView1.IsGroupRow(aRowHandle) Then selectedsIDs.Add(aRowHandle)
            Next

            'Si en selectedsIDs no hay ningún elemento...
            If (selectedsIDs.Count <= 0) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("Debe seleccionar un comprobante.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Si en selectedsIDs hay más de un elemento...
            If (selectedsIDs.Count > 1) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("Solo debe seleccionar un comprobante para poder ver el acuse.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK,
                 MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Se obtienen los datos necesarios
            Dim selectedRowHandle As Integer = selectedsIDs(0)
            ' The UUID column choice depends on GetCancelationType in the same way as in
            ' PreviewInvoiceXml.
            Dim _UUID As String = GridView1.GetRowCellValue(selectedRowHandle, If(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, StringsCancelaNETWinExe.UUID.ToUpper(), StringsCancelaNETWinExe.UUID_Timbrado_Por_Sat.ToUpper()))
            Dim _RFC As String = GridView1.GetRowCellValue(selectedRowHandle, StringsCancelaNETWinExe.RFCProveedor.ToUpper())
            Dim _IdGuadata As Integer = GridView1.GetRowCellValue(selectedRowHandle, StringsCancelaNETWinExe.IDGuardata.ToUpper())


            SelectProject(_UUID)

            Dim _generalConfig As CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion

            ' The acknowledgement is requested with the same Guardata dictionary, RFC, IdGuardata
            ' and source kind rule as the XML preview. The returned string is then shown in the
            ' same viewer.
            Dim cadenaXML As String = SatelliteModule.GetCancelledAcknowledgement(New Dictionary(Of SatelliteModule.SatelliteKind, Integer) From {{SatelliteModule.SatelliteKind.Guardata, _generalConfig.IdGuardataProject}}, _RFC, _IdGuadata, If(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, SatelliteModule.SatelliteKind.ValidaNet, SatelliteModule.SatelliteKind.Facturak), True)

            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()

            'Se crea un objeto de InvoiceXmlViewerForm y se muestran los datos del cfdi 
            Dim _comprobante As New CLS_ComprobanteInfo With {.CFDXML = cadenaXML}
            Dim oInvoiceViewer As New InvoiceXmlViewerForm(_comprobante)
            oInvoiceViewer.StartPosition = FormStartPosition.CenterParent
            oInvoiceViewer.ShowDialog()
        Catch ex As Exception
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            ' Failures are reported as acknowledgement query errors, with the exception text
            ' appended.
            MessageBox.Show(String.Format("Error al consultar el acuse.: {0}", ex.Message), StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            oSplash.Dispose()
            MyBase.SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' EVENTO CLICK DEL BOTÓN PARA ACEPTAR LA CANCELACIÓN
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AcceptCancellation(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' This handler answers a pending cancellation request by accepting it. The record is found
        ' and checked first, then the user confirms a reason and email, then AceptarCancelacion
        ' runs, then the supplier is notified and the grid is reloaded.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        ' The wait form is not shown until the reason dialog is confirmed. The close calls before
        ' then are guarded and have no effect.
        Dim oSplash As New SplashScreenManager(Me, GetType(WaitForm1), True, False)
        Try
            SetProgramMessage("Leyendo factura...")
            ' Se obtiene la factura seleccionada
            Dim selectedsIDs As List(Of Integer) = New List(Of Integer)
            Dim _selectedRows As Int32() = GridView1.GetSelectedRows
            For Each iRow As Int32 In _selectedRows
                Dim rowHandle As Integer = iRow
                ' Only data rows are kept. Group header handles never reach the single-row check.
                If Not GridView1.IsGroupRow(rowHandle) Then selectedsIDs.Add(rowHandle)
            Next

            'Si en selectedsIDs no hay ningún elemento...
            If (selectedsIDs.Count <= 0) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("Debe seleccionar un comprobante.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Si en selectedsIDs hay más de un elemento...
            If (selectedsIDs.Count > 1) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("Solo debe seleccionar un comprobante para poder aceptar el cancelación.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim selectedRowHandle As Integer = selectedsIDs(0)

            ' Se obtienen los datos necesarios
            Dim _UUID As String = GridView1.GetRowCellValue(selectedRowHandle, If(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, StringsCancelaNETWinExe.UUID.ToUpper(), StringsCancelaNETWinExe.UUID_Timbrado_Por_Sat.ToUpper()))
            ' The UUID is read with the same column rule as the preview handlers, and is used only
            ' to select the project. The cancellation record itself is found through the
            ' RFCProveedor cell.
            SelectProject(_UUID)

            Dim _generalConfig As CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
            Dim oComprobanteBAL As New CLS_ComprobanteBAL()
            Dim cfdCancelacionBal As New CLS_FacturasCancelacion_BAL()
            Dim cancelacionInfo As New CLS_FacturasCancelacion_Info()
            ' The record is fetched by the RFCProveedor cell converted to string. If that cell is
            ' Nothing, ToString throws and the outer Catch shows the exception message.
            cancelacionInfo = cfdCancelacionBal.GetCancelacionInfo((GridView1.GetRowCellValue(selectedsIDs(0), StringsCancelaNETWinExe.RFCProveedor.ToUpper())).ToString)

            ' A Nothing result means no cancellation record exists, and the handler stops before
            ' any dialog opens.
            If (cancelacionInfo Is Nothing) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("La factura no tiene registros.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Only a record in EnProceso status can be answered. Any other status stops here
            ' before the reason dialog opens.
            If (cancelacionInfo.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(String.Format("La factura {0} con UUID: {1} del proveedor {2} no tiene solicitu de cancelación.", cancelacionInfo.FolioSerie, cancelacionInfo.FolioNumber, cancelacionInfo.RFCEmisor),
                            StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' A record with a blank RFCEmisor cannot be answered. The user is told to run the task
            ' for invoices cancelled by PAC, and the message shows the record's UUID.
            If (String.IsNullOrWhiteSpace(cancelacionInfo.RFCEmisor)) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(String.Format("No es posible obtener información de facturas canceladas por PAC {0}." + vbCrLf +
                              "Ejecute una tarea de facturas canceladas por PAC.", cancelacionInfo.UUID), StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            'Verifica si se tiene un email registrado de la falla
            Dim email As String = String.Empty
            ' The email comes from the row's EMAIL_EMISOR cell first. When that is blank or
            ' whitespace, FindSupplierEmail is called with the record's RFCEmisor instead.
            email = GridView1.GetRowCellValue(selectedRowHandle, StringsCancelaNETWinExe.EMAIL_EMISOR.ToUpper()).ToString
            If (String.IsNullOrWhiteSpace(email)) Then email = FindSupplierEmail(cancelacionInfo.RFCEmisor)


            Dim message As String = String.Format("¿Desea que se acepte la cancelación del comprobante fiscal digital por internet con: {0}, {1} ?", cancelacionInfo.FolioSerie, cancelacionInfo.FolioNumber, cancelacionInfo.RFCEmisor)
            ' The dialog is prefilled with the resolved email and the question. Only
            ' DialogResult.Yes continues. Any other result falls through to Finally and changes
            ' nothing.
            Dim dlg As New CancellationReasonForm
            dlg.email = email
            dlg.NotificaMensaje = message
            If dlg.ShowDialog() = DialogResult.Yes Then
                oSplash.ShowWaitForm()
                oSplash.SetWaitFormCaption(StringsCancelaNETWinExe.WMBanner)
                oSplash.SetWaitFormDescription("Aceptar Cancelación y notificar a Proveedores...")
                ' The reason from the dialog is converted with ToString, trimmed, and stored in
                ' MotivoCancelacion. That stored value is what AceptarCancelacion receives.
                cancelacionInfo.MotivoCancelacion = dlg.razoncancelacion().ToString.Trim()
                Dim oCancelacion = New CLS_CancelacionCFDI()
                ' AttachInterfaces is applied to the new CLS_CancelacionCFDI before any operation
                ' runs on it.
                AttachInterfaces(oCancelacion)

                'Realiza el proceso de aceptación.
                oCancelacion.AceptarCancelacion(cancelacionInfo.UUID, cancelacionInfo.MotivoCancelacion)

                ' The acceptance call sits outside this inner Try, so if it throws, the outer
                ' Catch reports it and neither the notification nor the grid reload happens. A
                ' notification failure is caught here instead, so the grid still reloads and the
                ' user gets a warning. ermsg starts as Nothing, and += with Nothing gives just the
                ' exception text.
                Dim ermsg As String = Nothing
                Try
                    'Envia el acuse y aviso de cancelación a los proveedores
                    cancelacionInfo.EmailEmisor = dlg.email()
                    ' When _cancelConfig exists and its AdminEmail is non-empty, the admin address
                    ' is appended after a comma and a space. For example, dialog address E and
                    ' admin address A give "E, A".
                    If _cancelConfig IsNot Nothing AndAlso Not String.IsNullOrEmpty(_cancelConfig.GeneralConfig.AdminEmail) Then cancelacionInfo.EmailEmisor += ", " + _cancelConfig.GeneralConfig.AdminEmail
                    ' The second argument is False here and True in RejectCancellation. That flag
                    ' is the only difference between the two handlers' notification calls.
                    oCancelacion.NotificarRespuestaAProveedor(cancelacionInfo, False, dlg.razoncancelacion())
                Catch ex As Exception
                    ermsg += ex.Message
                End Try

                'Refrescar la vista
                GridControl1.DataSource = LoadCancellations(False)
                ' By the time this runs, the grid has already been rebound to a fresh
                ' LoadCancellations result, whether or not notification failed. The splash is
                ' closed before the outcome message is shown.
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                ' An empty ermsg means notification succeeded. Otherwise the collected exception
                ' text is shown as a warning.
                If String.IsNullOrWhiteSpace(ermsg) Then
                    MessageBox.Show("Cancelacion Aceptada del comprobante fiscal digita por internet", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(String.Format("Error al notificar la cancelación a los proveedores:{0}.", ermsg), StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK,
                               MessageBoxIcon.Exclamation)
                End If
            End If
        Catch exc As Exception
            ' This catches failures from the lookup, the dialog, the acceptance call or the grid
            ' reload. Only the exception message is shown.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            MessageBox.Show(exc.Message, StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' Guarded close: the form may already be closed, or, when the dialog was cancelled, it
            ' was never shown.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            oSplash.Dispose()
            MyBase.SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub
    ''' <summary>
    ''' This mirrors AcceptCancellation step for step: single-row selection, project selection,
    ''' record lookup by RFCProveedor, the EnProceso and RFCEmisor checks, email resolution, the
    ''' reason dialog, notification and grid reload. The differences are that it calls
    ''' RechazarCancelacion and passes True to NotificarRespuestaAProveedor.
    ''' </summary>
    Private Sub RejectCancellation(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Dim oSplash As New SplashScreenManager(Me, GetType(WaitForm1), True, False)
        Try
            SetProgramMessage("Leyendo factura...")
            ' Se obtiene la factura seleccionada
            Dim selectedsIDs As List(Of Integer) = New List(Of Integer)
            Dim _selectedRows As Int32() = GridView1.GetSelectedRows
            For Each iRow As Int32 In _selectedRows
                Dim rowHandle As Integer = iRow
                ' Group rows are excluded so that only data row handles are counted.
                If Not GridView1.IsGroupRow(rowHandle) Then selectedsIDs.Add(rowHandle)
            Next

            'Si en selectedsIDs no hay ningún elemento...
            If (selectedsIDs.Count <= 0) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("Debe seleccionar un comprobante.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Si en selectedsIDs hay más de un elemento...
            If (selectedsIDs.Count > 1) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("Solo debe seleccionar un comprobante para poder aceptar el cancelación.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK,
                           MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim selectedRowHandle As Integer = selectedsIDs(0)

            ' Se obtienen los datos necesarios
            Dim _UUID As String = GridView1.GetRowCellValue(selectedRowHandle, If(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, StringsCancelaNETWinExe.UUID.ToUpper(), StringsCancelaNETWinExe.UUID_Timbrado_Por_Sat.ToUpper()))
            ' The project is selected from the row's UUID before the record lookup, in the same
            ' order as the other handlers.
            SelectProject(_UUID)

            Dim _generalConfig As CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()

            Dim oComprobanteBAL As New CLS_ComprobanteBAL()
            Dim cfdCancelacionBal As New CLS_FacturasCancelacion_BAL()
            Dim cancelacionInfo As New CLS_FacturasCancelacion_Info()
            ' The lookup is keyed by the RFCProveedor cell, as in AcceptCancellation. A Nothing
            ' cell throws on ToString and ends in the outer Catch.
            cancelacionInfo = cfdCancelacionBal.GetCancelacionInfo((GridView1.GetRowCellValue(selectedsIDs(0), StringsCancelaNETWinExe.RFCProveedor.ToUpper())).ToString)

            If (cancelacionInfo Is Nothing) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show("La factura no tiene registros.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The same gate as in acceptance: only a record in EnProceso status can be rejected,
            ' and any other status stops here with a message.
            If (cancelacionInfo.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(String.Format("La factura {0} con UUID: {1} del proveedor {2} no tiene solicitu de cancelación.", cancelacionInfo.FolioSerie, cancelacionInfo.FolioNumber, cancelacionInfo.RFCEmisor),
                            StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' A blank RFCEmisor stops here, because the email fallback below needs it.
            If (String.IsNullOrWhiteSpace(cancelacionInfo.RFCEmisor)) Then
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                MessageBox.Show(String.Format("No es posible obtener información de facturas canceladas por PAC {0}." + vbCrLf +
                              "Ejecute una tarea de facturas canceladas por PAC.", cancelacionInfo.UUID), StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Verifica si se tiene un email registrado de la falla
            Dim email As String = String.Empty
            email = GridView1.GetRowCellValue(selectedRowHandle, StringsCancelaNETWinExe.EMAIL_EMISOR.ToUpper()).ToString
            ' The row's EMAIL_EMISOR cell is used first. FindSupplierEmail by RFCEmisor fills in
            ' only when that cell is blank.
            If (String.IsNullOrWhiteSpace(email)) Then email = FindSupplierEmail(cancelacionInfo.RFCEmisor)

            Dim message As String = String.Format("¿Desea rechazar la cancelación del comprobante fiscal digital por internet con: {0}, {1}?", cancelacionInfo.FolioSerie, cancelacionInfo.FolioNumber, cancelacionInfo.RFCEmisor)
            Dim dlg As New CancellationReasonForm
            dlg.email = email
            dlg.NotificaMensaje = message
            ' Only DialogResult.Yes continues. Any other result leaves the record untouched.
            If dlg.ShowDialog() = DialogResult.Yes Then
                oSplash.ShowWaitForm()
                oSplash.SetWaitFormCaption(StringsCancelaNETWinExe.WMBanner)
                oSplash.SetWaitFormDescription("Aceptar Cancelación y notificar a Proveedores...")
                ' The trimmed reason is stored on the record and passed to RechazarCancelacion.
                cancelacionInfo.MotivoCancelacion = dlg.razoncancelacion().ToString.Trim()
                Dim oCancelacion = New CLS_CancelacionCFDI()
                AttachInterfaces(oCancelacion)

                'Realiza el proceso de rechazo.
                oCancelacion.RechazarCancelacion(cancelacionInfo.UUID, cancelacionInfo.MotivoCancelacion)

                ' The rejection runs outside this inner Try, so its failure skips notification and
                ' the grid reload. A notification failure is only collected into ermsg.
                Dim ermsg As String = Nothing
                Try
                    'Envia el acuse y aviso de cancelación a los proveedores
                    cancelacionInfo.EmailEmisor = dlg.email()
                    ' &= does the same string concatenation as += does in AcceptCancellation. The
                    ' admin address is appended only when the configuration and its AdminEmail are
                    ' present.
                    If _cancelConfig IsNot Nothing AndAlso Not String.IsNullOrEmpty(_cancelConfig.GeneralConfig.AdminEmail) Then cancelacionInfo.EmailEmisor &= ", " & _cancelConfig.GeneralConfig.AdminEmail
                    ' True here, against False in AcceptCancellation, is the flag that separates a
                    ' rejection notice from an acceptance notice in this call.
                    oCancelacion.NotificarRespuestaAProveedor(cancelacionInfo, True, dlg.razoncancelacion())
                Catch ex As Exception
                    ermsg += ex.Message
                End Try

                'Refrescar la vista
                GridControl1.DataSource = LoadCancellations(False)
                ' By the time this runs, the grid has already been rebound to a fresh
                ' LoadCancellations result, whether or not notification failed. The splash closes
                ' before the outcome message.
                If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
                If String.IsNullOrWhiteSpace(ermsg) Then
                    MessageBox.Show("Cancelacion Aceptada del comprobante fiscal digita por internet", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(String.Format("Error al notificar la cancelación a los proveedores:{0}.", ermsg), StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK,
                               MessageBoxIcon.Exclamation)
                End If
            End If
        Catch exc As Exception
            ' Errors from the lookup, the dialog, the rejection call or the grid reload end here,
            ' and the exception message is shown.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            MessageBox.Show(exc.Message, StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' Guarded close, then disposal. The remaining lines restore the status message, the
            ' cursor and the event flag for the next click.
            If oSplash.IsSplashFormVisible Then oSplash.CloseWaitForm()
            oSplash.Dispose()
            MyBase.SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub
#End Region

End Class
