' Event handlers for the voucher list form: one cancels a single selected voucher, one opens the
' import dialog locked to received vouchers, one previews the focused voucher, and one reloads the
' list. Cancellation first cancels locally through CLS_ComprobanteBAL after the user confirms.
' When general configuration enables automatic sending to a project, it then sends the
' cancellation to that project's database for each selected row that has an IoUUID, and updates
' and logs the matching archive record. The import and preview handlers use bEnableEvents as a
' re-entry guard, and every handler restores the default cursor in its Finally block.
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.CoreFoundation.HashTool
Imports LORVAVEX.MINETRA.CoreFoundation.Logger.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Wrapper.eFacturas
Imports LORVAVEX.MINETRA.Core.eFacturas.Entidades

Partial Public NotInheritable Class CfdListForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Works on exactly one selected row; any other selection count is rejected before anything is
    ''' loaded or cancelled.
    ''' </summary>
    Private Sub CancelSelectedInvoices(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Me.Cursor = Cursors.[Default]
            Dim comprobanteBal As New CLS_ComprobanteBAL
            ' The early Return still runs the Finally block, so the selection is cleared and
            ' PerformClick is called on xVsita() here too.
            If Me._invoiceSelection.SelectedCount = 0 Then
                MessageBox.Show("No hay comprobante seleccionado para cancelar", msgCAPTION_APLICATION)
                Return
            End If
            ' With several rows selected, the selection is cleared so the user must start again
            ' with a single row.
            If Me._invoiceSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Seleccione únicamente un(a) {0} para cancelar", CurrentDocumentNameSingle), msgCAPTION_APLICATION, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me._invoiceSelection.ClearSelection()
                Return
            End If

            ' The id and book id come from the first selected row. A missing or non-numeric value
            ' makes CInt throw, which the outer Catch reports.
            Dim comprobanteId As Integer = CInt(TryCast(Me._invoiceSelection.GetSelectedRow(0), DataRowView)(conID))
            Dim comprobanteBookId As Integer = CInt(TryCast(Me._invoiceSelection.GetSelectedRow(0), DataRowView)(gconIDComprobanteBook))
            Dim uuid As String = TryCast(Me._invoiceSelection.GetSelectedRow(0), DataRowView)(conUUID).ToString
            Dim comprobante As New CLS_ComprobanteInfo
            comprobante.Id = comprobanteId
            comprobante.ComprobanteBookId = comprobanteBookId
            ' GetComprobante returns the stored voucher, replacing the object that held only the
            ' two keys.
            comprobante = comprobanteBal.GetComprobante(comprobante)
            ' Because of the checks above, the {0} placeholder always receives 1 here.
            If MessageBox.Show(String.Format("Confirme la cancelación de " & comprobante.FolioSeries & "-" & comprobante.FolioNumber & " para " & CurrentDocumentNameSingle & " {0}?", Me._invoiceSelection.SelectedCount), msgCAPTION_APLICATION, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim cancelled As Boolean = False
                ' An already cancelled voucher only gets a message, so cancelled stays False and
                ' no success message is shown.
                If comprobante.IsCancelled Then
                    MessageBox.Show("La factura " & comprobante.FolioSeries & "-" & comprobante.FolioNumber & " ya se encuentra cancelada de forma definitiva.", msgCAPTION_APLICATION, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Else
                    ' A result greater than zero counts as success, and the grid row's cancelled
                    ' column is set to 1 without reloading.
                    If comprobanteBal.CancelaComprobante(comprobante, False) > 0 Then
                        TryCast(Me._invoiceSelection.GetSelectedRow(0), DataRowView)(conCancelado) = 1 'Si esta cancelado permanecera con 1, caso contrario cambia
                        cancelled = True
                    End If
                End If

                'aqui es la parte de cancelados ahora es concentrado de timbre y de cancelados
                If cancelled Then
                    MessageBox.Show("Cancelación realizada, esta factura se cancelará de forma automática.", msgCAPTION_APLICATION, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            End If

            ' The configuration is loaded even when the user answered No. Whether anything is sent
            ' depends on CanceloDocumento, which is read from the same comprobanteBal instance
            ' used above.
            Dim generalConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

            ' A missing configuration, a project id of zero or less, or automatic sending switched
            ' off skips the external step entirely.
            If comprobanteBal.CanceloDocumento AndAlso Not generalConfig Is Nothing AndAlso generalConfig.IdGuardataProject > 0 AndAlso generalConfig.IsAutomaticSending2Guardata Then
                Dim licenseProxy As New CLS_LicenseServiceProxy
                ' The license service is activated before the project is fetched. The project's
                ' server, user, password and database make up the connection string used for every
                ' row below.
                licenseProxy.LicenseServiceActive()
                Dim project As CLS_ProjectInfo = licenseProxy.GetProject(generalConfig.IdGuardataProject)
                Dim connectionString As String = SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
                Dim guardataCore As New CLS_IoXMLBAL.CLS_Interface2GuardataCore
                Dim guardataInterface As New CLS_Interface2Guardata
                Dim numOfFilesSent As Integer = 0
                Dim skippedCount As Object = 0

                ' Loops over all selected rows, even though only one row can be selected at this
                ' point.
                For i As Integer = 0 To Me._invoiceSelection.SelectedCount - 1
                    ' Rows with a blank or whitespace-only IoUUID are not sent and are only
                    ' counted in skippedCount.
                    If Not String.IsNullOrEmpty(TryCast(Me._invoiceSelection.GetSelectedRow(i), DataRowView)(conIoUUID).ToString.Trim) Then
                        Try
                            ' StartCancelacion returns a table of errors. A table that is Nothing
                            ' or empty is treated as success in both checks below.
                            Dim cancelErrors As Hashtable = guardataInterface.StartCancelacion(TryCast(Me._invoiceSelection.GetSelectedRow(i), DataRowView)(conIoUUID), connectionString, xVsita(), "WSPACEEFAA", numOfFilesSent)

                            Dim maestraBal As New CLS_gMaestraBAL
                            Dim maestraInfo As New CLS_gMaestraInfo
                            maestraInfo = maestraBal.GetEntityObjectsByUUID(TryCast(Me._invoiceSelection.GetSelectedRow(i), DataRowView)(conIoUUID), connectionString)
                            ' The archive record is changed only when it exists with an ID above
                            ' zero and the cancellation returned no errors. It is then marked
                            ' invalid and cancelled, saved through the same connection string, and
                            ' logged as a successful cancellation.
                            If Not maestraInfo Is Nothing AndAlso maestraInfo.ID > 0 AndAlso (cancelErrors Is Nothing OrElse cancelErrors.Keys.Count = 0) Then
                                maestraInfo.IsValid = False
                                maestraInfo.Cancelado = True
                                maestraInfo.Informacion = "Marcado como cancelado"
                                maestraBal.Save(maestraInfo, , , connectionString)

                                CLS_BitacoraBAL.PushBitacora("Directory show == 1!!!", String.Format("CANCELADO: Serie: {0} Folio: {1}", maestraInfo.Serie, maestraInfo.Folio), String.Empty, CLS_BitacoraInfo.eTipoOperacion.CANCELACIONFACTURASUCCESS,
                                                             System.Reflection.MethodBase.GetCurrentMethod().Name, maestraInfo.Origen, String.Empty)
                            End If

                            ' The archive record is saved as cancelled only when no errors were
                            ' returned. The first error entry is thrown to the inner Catch, which
                            ' shows it and moves on to the next row.
                            If Not cancelErrors Is Nothing AndAlso cancelErrors.Keys.Count > 0 Then
                                For Each key As String In cancelErrors.Keys
                                    Throw New Exception(CStr(cancelErrors(key)))
                                Next

                            Else

                                ' Marks the row as having its cancellation sent, and repaints the
                                ' form so the change is visible.
                                TryCast(Me._invoiceSelection.GetSelectedRow(i), DataRowView)(conCancelacionEnviada) = 1
                                Me.Refresh()
                            End If

                        Catch sendEx As Exception
                            ' Errors for a single row are shown here and do not stop the loop, so
                            ' the remaining rows are still processed.
                            MessageBox.Show(sendEx.Message, "CFDI40-Consolidado", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End Try
                    Else
                        skippedCount += 1
                    End If
                Next
            End If

        Catch ex As Exception
            ' Catches failures outside the per-row handling, such as loading the voucher,
            ' configuration or project.
            MessageBox.Show(ex.Message)
        Finally
            ' Cleanup runs on every path, including the early returns, and ends with PerformClick
            ' on xVsita().
            Me._invoiceSelection.ClearSelection()
            Me.SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.[Default]
            xVsita().PerformClick()
        End Try
    End Sub


    ''' <summary>
    ''' Opens the import form for received vouchers. The click is ignored while bEnableEvents is
    ''' False, which blocks re-entry during another handler.
    ''' </summary>
    Private Sub ShowImportDialog(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Using importForm As New xFEC610014

                    With importForm
                        ' The direction is fixed to RECIBIDO, and its combo box is made read-only
                        ' so the user cannot switch to another direction.
                        .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.RECIBIDO
                        .ImportDirectionComboBoxEdit.Properties.ReadOnly = True
                    End With

                    ' ShowDialog blocks until the form closes. PerformClick then runs, and the
                    ' Using block disposes the form.
                    importForm.ShowDialog()
                    xVsita().PerformClick()
                End Using

            Catch ex As Exception
                MessageBox.Show(String.Format("{0}", ex.Message))
            Finally
                Me.SetProgramMessage(String.Empty)
                Me.bEnableEvents = True
                Me.Cursor = Cursors.[Default]
            End Try
        End If

    End Sub


    Private Sub PreviewSelectedInvoice(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Nothing happens when the grid has no rows or no focused row.
                If xVsita().RowCount > 0 AndAlso xVsita().GetFocusedRow IsNot Nothing Then
                    Dim comprobanteId As Integer = CInt(TryCast(xVsita().GetFocusedRow, DataRowView)(conID))
                    Dim comprobanteBookId As Integer = CInt(TryCast(xVsita().GetFocusedRow, DataRowView)(gconIDComprobanteBook))
                    Dim previewText As String = gTextPreview

                    'Crear objeto de preview
                    Dim comprobanteBal As New CLS_ComprobanteBAL
                    Dim comprobante As New CLS_ComprobanteInfo

                    comprobante.Id = comprobanteId
                    comprobante.ComprobanteBookId = comprobanteBookId
                    comprobante = comprobanteBal.GetComprobante(comprobante)
                    ' Only this loaded copy is changed: its series is replaced with gTextPreview
                    ' before it is handed to the preview.
                    comprobante.FolioSeries = previewText

                    ' The preview selector receives the voucher and 0, and lets the user choose
                    ' between PDF and print output.
                    Call CLS_FacturaPreview.ShowPreviewSelector(comprobante, 0) 'Ahora muestra un dialogo con opciones para ver PDF o Impresiones
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("{0}", ex.Message))
            Finally
                Me.SetProgramMessage(String.Empty)
                Me.bEnableEvents = True
                Me.Cursor = Cursors.[Default]
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one has no bEnableEvents guard. Any error from LoadInvoices
    ''' is shown with a fixed prefix, and the cursor is always restored.
    ''' </summary>
    Private Sub OnRefreshRequested(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.LoadInvoices()
        Catch ex As Exception
            MessageBox.Show("Error en delegado CargaBaseDeHechos. " & ex.Message)
        Finally
            Me.Cursor = Cursors.[Default]
        End Try
    End Sub

End Class
