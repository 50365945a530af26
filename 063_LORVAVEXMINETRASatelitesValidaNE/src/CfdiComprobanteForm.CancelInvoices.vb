' Handles the form's ribbon commands on its grid of invoice records: cancelling one record,
' importing XML, previewing, sending by mail, exporting XML and PDF, and scheduling payment. Every
' handler except the cancel one first checks bEnableEvents and clears it while it runs, so a
' second click is ignored until the Finally block sets it back and restores the cursor.
' Cancelling, exporting and payment scheduling act on the checked rows in _gridSelection, while
' preview and mail act on the focused row of aaVsitb(). Record ids come from DataRowView columns
' and go through CLS_ComprobanteBAL.GetComprobante. Results are written back into the same row so
' the grid shows them at once.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class CfdiComprobanteForm
    Inherits eBookGeneralRibbonForm






    ''' <summary>
    ''' Cancels the single checked record, and then, when the BAL and the general configuration
    ''' allow it, also cancels it by UUID in a configured remote project database. It does not check
    ''' bEnableEvents, but its Finally still sets it back to True and reloads the grid.
    ''' </summary>
    Private Sub CancelSelectedInvoices(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Me.Cursor = Cursors.Default
            Dim BALComprobante As New CLS_ComprobanteBAL
            Dim wasImporting As Boolean = False

            ' Exit Sub here and below still runs the Finally block, so the selection is cleared
            ' and the grid reloaded even when nothing is processed.
            If Me._gridSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ningún registro", "Aviso")
                Exit Sub
            End If

            '----si se hace mas de una seleccion se debera mandar mensaje que no se puede procesar con esta opcion
            If Me._gridSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("No puede procesar varios a la vez, solo un {0}", "documento"), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me._gridSelection.ClearSelection()
                Exit Sub
            End If

            ' After the two count checks exactly one row is checked, so index 0 is that row.
            Dim idComprobante As Integer = CType(Me._gridSelection.GetSelectedRow(0), DataRowView)("ComprobanteId")
            Dim idComprobanteBook As Integer = CType(Me._gridSelection.GetSelectedRow(0), DataRowView)("ComprobanteBookId")
            Dim uuid = CType(Me._gridSelection.GetSelectedRow(0), DataRowView)("UUID").ToString

            Dim lComprobanteInfo As New CLS_ComprobanteInfo
            Dim lDetailCFD As CLS_ComprobanteInfo

            lComprobanteInfo.Id = idComprobante
            lComprobanteInfo.ComprobanteBookId = idComprobanteBook

            ' The full record is loaded so the confirmation text, the IsCancelled check and
            ' CancelaComprobante all work from stored data rather than from grid columns.
            lDetailCFD = BALComprobante.GetComprobante(lComprobanteInfo)

            ' {0} is the line break and {1}-{2} build the folio, e.g. series "A" with number 15
            ' shows "A-15". Nothing is cancelled unless the user answers Yes.
            If MessageBox.Show(String.Format("¿Deseas cancelar el Comprobante con folio: {1}-{2}?{0}total de comprobantes seleccionados.{0}Ojo: no tiene vuelta atras; las operaciones no se realizaran hasta que indiques continuar.{0}{0}", vbNewLine, lDetailCFD.FolioSeries, lDetailCFD.FolioNumber), "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then


                ' A record already marked cancelled is only reported, and CancelaComprobante is
                ' not called again.
                If lDetailCFD.IsCancelled Then
                    MessageBox.Show("El Comprobante: " & lDetailCFD.FolioSeries & "-" & lDetailCFD.FolioNumber & " ya ha sido marcada como cancelado", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else

                    ' A positive return is treated as success. The row's Cancelado column is set
                    ' so the grid shows the change before the reload in Finally.
                    If BALComprobante.CancelaComprobante(lDetailCFD, False) > 0 Then
                        CType(Me._gridSelection.GetSelectedRow(0), DataRowView)("Cancelado") = 1
                        wasImporting = True
                    End If

                End If

            End If

            ' wasImporting is set only after a successful local cancellation, so this message
            ' appears only in that case.
            If wasImporting Then
                MessageBox.Show("El proceso de cancelación ha tardado mas de lo habitual.",
                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            '---------------2016.09.30  cancelar contablemente el documento-----------
            '-------------------------------------------------------------------------
            Dim cfgBase As CLS_GeneralConfigInfo = CType(New Global.LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL, Global.LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL).LoadGeneralConfiguracion
            ' The remote cancellation needs all four conditions: the BAL's CanceloDocumento flag,
            ' a loaded configuration, a positive project id, and automatic sending switched on. If
            ' any is false, only the local cancellation stands.
            If BALComprobante.CanceloDocumento Then
                If cfgBase IsNot Nothing Then
                    If cfgBase.IdGuardataProject > 0 Then
                        If cfgBase.IsAutomaticSending2Guardata Then
                            '-------------2017.04.20
                            Dim lCheckNet As New CLS_LicenseServiceProxy
                            ' The license service proxy is also used below to fetch the project
                            ' when the local lookup finds nothing.
                            lCheckNet.LicenseServiceActive()
                            '--obtener el proyecto de la seleccciada
                            Dim objdestino As CLS_ProjectInfo = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(cfgBase.IdGuardataProject)
                            ' The project is looked up locally first. The license service is asked
                            ' only when the local lookup returns Nothing.
                            If objdestino Is Nothing Then
                                objdestino = lCheckNet.GetProject(cfgBase.IdGuardataProject)
                            End If
                            ' This one connection string is passed to StartCancelacion, to the
                            ' lookup by UUID and to Save, so all three use the same remote
                            ' database.
                            Dim sc As String = SqlHelper.BuildSQLConnectionString(objdestino.EbookServer, objdestino.EbookUser, objdestino.EbookPassword, objdestino.EbookDatabase)

                            Dim objcore = New CLS_IoXMLBAL.CLS_Interface2GuardataCore()
                            Dim fwbackend As New eFacturasWinForms.CLS_Interface2Guardata()
                            Dim tr As Integer = 0, errores As Integer = 0
                            Dim i = 0
                            Dim listerror As Hashtable
                            ' Because of the single-selection check above, this loop covers one
                            ' row. Each row is handled in its own Try, so an error shows a message
                            ' and the loop moves to the next index.
                            For i = 0 To Me._gridSelection.SelectedCount - 1
                                ' A row with an empty or blank UUID cannot be cancelled remotely.
                                ' It is only counted in errores.
                                If Not String.IsNullOrEmpty(CType(Me._gridSelection.GetSelectedRow(i), DataRowView)("UUID").ToString.Trim()) Then
                                    Try
                                        ' The returned Hashtable holds error messages. Nothing or
                                        ' an empty table means this UUID was cancelled without
                                        ' errors.
                                        listerror = fwbackend.StartCancelacion(CType(Me._gridSelection.GetSelectedRow(i), DataRowView)("UUID"), sc, aaVsita(), "Cancelando Guadata", tr)
                                        '--------------------------4.20.2017
                                        '--------------------------actualizar la cabecera del maestro 
                                        Dim objmaestrabal As New CLS_gMaestraBAL
                                        Dim objmaestra As New CLS_gMaestraInfo
                                        ' The repository header is marked cancelled and logged
                                        ' here only when StartCancelacion reported no errors for
                                        ' this UUID.
                                        objmaestra = objmaestrabal.GetEntityObjectsByUUID(CType(Me._gridSelection.GetSelectedRow(i), DataRowView)("UUID"), sc)
                                        If objmaestra IsNot Nothing AndAlso (listerror Is Nothing OrElse listerror.Keys.Count = 0) Then
                                            ' Only a record that was found with a positive ID is
                                            ' changed. It is flagged invalid and cancelled, then
                                            ' saved and logged with its series-folio.
                                            If objmaestra.ID > 0 Then
                                                objmaestra.IsValid = False
                                                objmaestra.Cancelado = True
                                                objmaestra.Informacion = "CANCELADO"
                                                objmaestrabal.Save(objmaestra, Nothing, Nothing, sc)
                                                CLS_BitacoraBAL.PushBitacora("CANCELADO", String.Format("Se Marco como cancelado: {0}-{1}", objmaestra.Serie, objmaestra.Folio), String.Empty, 0, "Guadata", objmaestra.Origen, String.Empty)
                                            End If
                                        End If
                                        '------------------------------------------------------------------
                                        If listerror IsNot Nothing AndAlso listerror.Keys.Count > 0 Then
                                            ' Throwing inside the loop leaves it on the first key,
                                            ' so the inner Catch shows only the first error
                                            ' message.
                                            For Each skey As String In listerror.Keys
                                                Throw New Exception(listerror.Item(skey))
                                            Next
                                        Else
                                            ' On success the row is flagged Modificado. DoEvents
                                            ' lets the grid repaint before the next row.
                                            CType(Me._gridSelection.GetSelectedRow(i), DataRowView)("Modificado") = 1
                                            Windows.Forms.Application.DoEvents()
                                        End If
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, "Guadata", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End Try
                                Else
                                    errores += 1
                                End If
                            Next
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors outside the per-row Try, such as loading the record or the configuration, end
            ' the whole operation with one message.
            MessageBox.Show(ex.Message)
        Finally
            Me._gridSelection.ClearSelection()
            Me.SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
            ' Reloading replaces the in-memory Cancelado and Modificado flags with the stored
            ' state.
            LoadReportData()
        End Try

    End Sub

#Region "Descargables XML's y PDF's"
    ''' <summary>
    ''' Opens the import form fixed to received documents, with the direction combo made read-only
    ''' so it cannot be changed. The grid is reloaded once the modal dialog closes, and Using
    ''' disposes the form afterwards.
    ''' </summary>
    Private Sub ShowImportDialog(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If Me.bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try


                Using FormImportaXML As New xFEC610014
                    FormImportaXML.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.Recibidos
                    FormImportaXML.ImportDirectionComboBoxEdit.Properties.ReadOnly = True
                    FormImportaXML.ShowDialog()
                    LoadReportData()
                End Using

            Catch ex As Exception
                MessageBox.Show(String.Format("Error al ejecutar el proceso.{0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Previews the focused row, not the checked rows. Nothing happens when the view has no rows or
    ''' no focused row.
    ''' </summary>
    Private Sub PreviewSelectedInvoice(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Me.aaVsitb().RowCount > 0 Then
                    If Not Me.aaVsitb().GetFocusedRow Is Nothing Then
                        Dim lcomprobanteId As Integer = CType(Me.aaVsitb().GetFocusedRow, DataRowView)("ComprobanteId")
                        Dim lcomprobanteBookid As Integer = CType(Me.aaVsitb().GetFocusedRow, DataRowView)("ComprobanteBookId")
                        Dim flder As String = "Facturak_Estandarizadas"
                        Dim oComp As New CLS_ComprobanteBAL
                        Dim lData As New CLS_ComprobanteInfo()
                        lData.Id = lcomprobanteId
                        lData.ComprobanteBookId = lcomprobanteBookid
                        lData = oComp.GetComprobante(lData)
                        ' FolioSeries is replaced with the fixed string in flder after loading, so
                        ' the preview receives that string instead of the stored series.
                        lData.FolioSeries = flder
                        CLS_FacturaPreview.ShowPreviewSelector(lData, 0)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Error al ejecutar el proceso.{0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds an eight-field, semicolon-joined parameter string from the focused row and hands it
    ''' to MainHomeProcess under the "SentHomeMail" command.
    ''' </summary>
    Private Sub SendInvoiceFiles(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Me.aaVsitb().RowCount > 0 Then
                    If Not Me.aaVsitb().GetFocusedRow Is Nothing Then
                        Dim xml As String = CType(Me.aaVsitb().GetFocusedRow, DataRowView)("File_Xml").ToString

                        Dim fol As String = CType(Me.aaVsitb().GetFocusedRow, DataRowView)("UUID").ToString
                        Dim cfd As String = "Facturak_Estandarizadas"
                        Dim comprobanteBookId As String = CType(Me.aaVsitb().GetFocusedRow, DataRowView)("ComprobanteBookId").ToString
                        Dim comprobanteId As String = CType(Me.aaVsitb().GetFocusedRow, DataRowView)("ComprobanteId").ToString
                        Dim uuid As String = CType(Me.aaVsitb().GetFocusedRow, DataRowView)("UUID").ToString
                        SetProgramMessage("Prepare the enable to send  by email")
                        ' The pattern "[\d]+" matches the first whole run of digits. When there
                        ' is no digit, Val("") is 0 and the trailing-digit fallback is used instead.
                        fol = Regex.Match(fol, "[\d]+").Value
                        ' fol and uuid both come from the UUID column, so the fallback reads the
                        ' same text. A first digit run such as "000" also gives Val 0 and uses the
                        ' fallback. For example, "X7Y" gives "7", while "ABC" gives an empty match
                        ' and falls through.
                        If Val(fol) = 0 Then
                            fol = ExtractTrailingDigits(uuid)
                        End If
                        ' The field order is login, password, the "ValidaNET" tag, XML file,
                        ' folder string, folio digits, book id and record id. It must match the
                        ' order String.Format joins them in.
                        Dim lparams As String() = {Global.LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, Global.LORVAVEX.EVRERA.[GLOBAL].gUsuario.Password, "ValidaNET", xml, cfd, fol, comprobanteBookId, comprobanteId}
                        MainHomeProcess("SentHomeMail", String.Format("{0};{1};{2};{3};{4};{5};{6};{7}", lparams))

                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Error al ejecutar el proceso.{0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Exporting is delegated to _invoiceExporter with the current checked rows. Any exception is
    ''' shown as a message, and the guard is still released.
    ''' </summary>
    Private Sub ExportXml(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Exportando archivos XML  ...")
                Me._invoiceExporter.ExportXML(Me._gridSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("Error al ejecutar el proceso.{0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same as ExportXml, but it also passes the received-documents direction to the PDF export.
    ''' </summary>
    Private Sub ExportPdf(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Exportando archivos PDF y XML ...")
                Me._invoiceExporter.ExportPDF(Me._gridSelection, CLS_ComprobanteInfo.eCFDDirection.Recibidos)


            Catch ex As Exception
                MessageBox.Show(String.Format("Error al ejecutar el proceso.{0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


#End Region


#Region "Facturas Programables"

    ''' <summary>
    ''' Schedules payment for every checked row after one confirmation. A wait form shows progress,
    ''' and each row is checked and updated on its own.
    ''' </summary>
    Private Sub MarkInvoicesPaid(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim compBal As New CLS_ComprobanteBAL()
                Dim result As DialogResult

                ' Exit Sub inside the Try still runs Finally, so bEnableEvents and the cursor are
                ' restored. CloseWaitForm runs only if the wait form is visible.
                If Me._gridSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ningún registro")
                    Exit Sub
                End If

                Dim labelConfirm As String = "¿Deseas programar a pagarse los "


                ' The prompt includes the checked-row count, e.g. 3 rows gives "programar a
                ' pagarse los 3 comprobantes seleccionados?".
                result = MessageBox.Show(labelConfirm & Me._gridSelection.SelectedCount.ToString &
                                         (" comprobantes seleccionados?" & vbNewLine & " " &
                                         vbNewLine & " Los documentos se programarán en el dia" &
                                         vbNewLine & " que se han programado en las facturas en el campo Fecha Programada" &
                                         vbNewLine & " Faltante"),
                                         "Advertencia", MessageBoxButtons.YesNo, MessageBoxIcon.Question)


                If result = DialogResult.Yes Then

                    ' The wait form is shown only if it is not already visible, so a second
                    ' ShowWaitForm call is avoided.
                    If Not aaVsita().IsSplashFormVisible Then aaVsita().ShowWaitForm()
                    aaVsita().SetWaitFormCaption("Preparando documento para programar(...)")

                    For i2 As Integer = 0 To Me._gridSelection.SelectedCount - 1
                        Dim idComprobante As Integer = CType(Me._gridSelection.GetSelectedRow(i2), DataRowView)("ComprobanteId")
                        Dim idComprobanteBook As Integer = CType(Me._gridSelection.GetSelectedRow(i2), DataRowView)("ComprobanteBookId")
                        Dim bankFile As String = CType(Me._gridSelection.GetSelectedRow(i2), DataRowView)("ArchivoBancario").ToString
                        ' A DBNull in Proceso becomes an empty string before CStr.
                        Dim process As String = CStr(IIf(IsDBNull(CType(Me._gridSelection.GetSelectedRow(i2), DataRowView)("Proceso")), String.Empty, CType(Me._gridSelection.GetSelectedRow(i2), DataRowView)("Proceso")))

                        Dim lComprobanteInfo As New CLS_ComprobanteInfo
                        Dim lDetailCFD As CLS_ComprobanteInfo

                        lComprobanteInfo.Id = idComprobante
                        lComprobanteInfo.ComprobanteBookId = idComprobanteBook

                        lDetailCFD = compBal.GetComprobante(lComprobanteInfo)
                        ' FolioSeries is overwritten before the checks, so the messages below show
                        ' this fixed string followed by the folio number.
                        lDetailCFD.FolioSeries = "Facturak_Estandarizadas"

                        ' The checks run in order: cancelled, then paid, then already scheduled. A
                        ' record that is both cancelled and paid is reported as cancelled, and
                        ' none of these three is changed.
                        If lDetailCFD.IsCancelled Then
                            MessageBox.Show("El Comprobante: " & lDetailCFD.FolioSeries & "-" & lDetailCFD.FolioNumber & " esta cancelado, no se puede programar", "Programar pago", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf lDetailCFD.IsPaid Then
                            MessageBox.Show("El Comprobante: " & lDetailCFD.FolioSeries & "-" & lDetailCFD.FolioNumber & " ya ha sido pagado", "Programar pago", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf lDetailCFD.IsProgramado Then
                            MessageBox.Show("El Comprobante: " & lDetailCFD.FolioSeries & "-" & lDetailCFD.FolioNumber & " ya ha sido programado", "Programar pago", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            ' Both flags are set on the loaded record before PagaComprobante, so
                            ' they are what gets stored.
                            lDetailCFD.IsProgramado = True
                            lDetailCFD.EstadoPagado = 1
                            Dim resultPagado As Integer = compBal.PagaComprobante(lDetailCFD)
                            Dim lBalPago As New CLS_HistorialEstatusPagadoBAL()
                            Dim lPago As CLS_HistorialEstatusPagadoInfo = New CLS_HistorialEstatusPagadoInfo()
                            Dim balEstatus As New ClS_EstatusPagadoBAL()
                            'Inserta el historial de pago
                            lPago.Estatus = balEstatus.GetEstado(ClS_EstatusPagadoBAL.eEstadoPagado.Programada)
                            lPago.ComprobanteBookId = idComprobanteBook
                            lPago.ComprobanteId = idComprobante
                            lPago.UUID = lDetailCFD.UUID
                            ' The history record is inserted, and the in-memory row updated so the
                            ' grid reflects the change without a reload, only when PagaComprobante
                            ' returned a positive result: Pagado=1, Programada=1, and Estatus
                            ' copied from the history record.
                            If resultPagado > 0 Then
                                lBalPago.Insert(lPago)
                                'Marca como pagado y programado
                                CType(Me._gridSelection.GetSelectedRow(i2), DataRowView)("Pagado") = 1
                                CType(Me._gridSelection.GetSelectedRow(i2), DataRowView)("Estatus") = lPago.Estatus
                                CType(Me._gridSelection.GetSelectedRow(i2), DataRowView)("Programada") = 1
                                CType(Me._gridSelection.GetSelectedRow(i2), DataRowView)("Modificado") = 1
                            End If
                        End If
                        ' The progress text is one-based, e.g. the second of five rows shows
                        ' "Procesando 2 de 5". It is updated for skipped rows too.
                        aaVsita().SetWaitFormCaption(String.Format("Elemento(s) programados"))
                        aaVsita().SetWaitFormDescription(String.Format("Procesando {0} de {1}", i2 + 1, Me._gridSelection.SelectedCount))
                    Next
                End If
            Catch ex As Exception
                ' An exception stops the loop. Rows already processed keep their changes.
                MessageBox.Show("Error al regenerar la facturas pagadas" & ex.Message)
            Finally
                ' The selection is cleared after every run, whether it succeeded, failed or was
                ' declined.
                If aaVsita().IsSplashFormVisible Then aaVsita().CloseWaitForm()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                Me._gridSelection.ClearSelection()
            End Try
        End If
    End Sub

#End Region


End Class
