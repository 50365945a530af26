' Loads outbound invoices for a date range and status into the invoice grid, drops those already
' matched by a payment complement, flags scheduled ones, and nests transfer-lot rows under each
' invoice by Folio. The remaining handlers act on that grid: one prints the focused invoice
' through an external process, two export the checked rows as XML or PDF, and one schedules
' payment for the checked rows. The print and export handlers share bEnableEvents as a reentrancy
' guard, cleared on entry and restored in Finally. _invoiceSelection, the grid's check-mark
' selection, feeds the exports and payment scheduling, and scheduling clears it when done.
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.EVRERA.GLOBAL
Imports DevExpress.XtraEditors

Partial Public NotInheritable Class CfdListForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Builds the grid source in stages: query invoices, collect unpaid folios, fetch their
    ''' complements, hide matched invoices, flag scheduled ones, add lot rows for CFDI records, then
    ''' bind a DataSet with a Folio relation.
    ''' </summary>
    Private Sub LoadInvoices()

        Dim sUUIDFilter As String
        Dim oTable As DataTable

        Me.Cursor = Cursors.WaitCursor
        Try

            Dim oBusinessLogicFact As New CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}

            ' Empty date editors are filled in place before querying, so the range is always
            ' bounded and the defaults stay visible to the user.
            If grdFechaInicio.EditValue Is Nothing Then
                grdFechaInicio.DateTime = #1/1/2000#
            End If
            If grdFechaFin.EditValue Is Nothing Then
                grdFechaFin.DateTime = Date.Now
            End If

            ' Equal dates pass; only a start strictly after the end aborts, and the Finally block
            ' still restores the cursor.
            If grdFechaInicio.DateTime > grdFechaFin.DateTime Then
                MessageBox.Show("La fecha de inicio no puede ser mayor que la fecha final.")
                Exit Sub
            Else
                ' The end bound sent is the day after the chosen end, so choosing 5 Mar to 5 Mar
                ' sends 6 Mar as the upper date; dates travel as culture-formatted short date
                ' strings, and the first column of the selected status row is the status argument.
                oTable = oBusinessLogicFact.GetComprobantesTable2("Invoices",
                                                 grdFechaInicio.DateTime.ToShortDateString, grdFechaFin.DateTime.AddDays(1).ToShortDateString,
                                                 grdStatus.GetSelectedDataRow()(0))
            End If

            Dim bRows As New List(Of DataRow)

            ' Every row not marked Paid adds its Folio to a quoted, comma-separated list, so
            ' folios A1 then B2 give 'A1','B2'; Paid rows add nothing, and with no unpaid rows the
            ' filter stays empty.
            sUUIDFilter = String.Empty

            If oTable IsNot Nothing Then
                If oTable.Rows.Count > 0 Then
                    For Each row As DataRow In oTable.Rows
                        If row.Item("Status").ToString = "Paid" Then
                            bRows.Add(row)
                        Else
                            If sUUIDFilter = String.Empty Then
                                sUUIDFilter = String.Format("'{0}'", row.Item("Folio").ToString)
                            Else
                                sUUIDFilter &= String.Format(",'{0}'", row.Item("Folio").ToString)
                            End If
                        End If
                    Next
                End If
            End If

            Dim oDT As DataTable

            ' The complement table's CFDIUUID column is compared with invoice Folio in the next
            ' loop, while its Folio column drives the scheduling flags after that.
            oDT = (New BusinessLayer.Complementos.CLS_RecepcionPagosBAL).GetComprobantesByUUIDs(sUUIDFilter, CLS_ComprobanteInfo.eCFDDirection.Outbound)

            'Here we have already the complemtary information

            If oTable IsNot Nothing Then
                If oTable.Rows.Count > 0 Then
                    Dim oDView As New DataView(oTable)
                    oDView.Sort = "Folio"
                End If
            End If

            'We must not show the paid invoices, or invoices which are already schedulled
            For I = 0 To oTable.Rows.Count - 1 Step 1
                ' A matched row is only marked Deleted, not removed, so Rows.Count and the index
                ' stay stable during the loop; Exit For stops after the first match, and deleted
                ' rows are skipped by later Select calls and by the default view bound to the
                ' grid.
                Dim oRowTextile As DataRow = oTable.Rows(I)
                For Each oRowCFDI As DataRow In oDT.Rows
                    If oRowTextile.Item("Folio").ToString = oRowCFDI.Item("CFDIUUID").ToString Then
                        oRowTextile.Delete()

                        Exit For
                    End If
                Next
            Next

            ' Declared as Object, this name refers to the same table as oDT, so the calls below
            ' bind late at run time and rows added through it go into the complement table.
            Dim oTransferedLoteRows As Object = oDT

            ' Each complement sets IsSchedulled on every still-visible invoice row with the same
            ' Folio; Select returns an empty array when none match, so nothing changes then.
            For Each oRowCFDI As DataRow In oDT.Rows
                Dim rowsInvoicesSchedulled() As DataRow = oTable.Select(String.Format("Folio = '{0}'", oRowCFDI.Item("Folio")))
                If rowsInvoicesSchedulled.Length > 0 Then
                    For Each oRowCFDI2 As DataRow In rowsInvoicesSchedulled
                        oRowCFDI2.Item("IsSchedulled") = True
                    Next
                End If
            Next

            ' A complement result with no columns gets its schema here, so the Folio lookups and
            ' the DataRelation below find the columns they need.
            If oTransferedLoteRows.Columns.Count = 0 Then
                oTransferedLoteRows.Columns.Add("Folio", GetType(String))
                oTransferedLoteRows.Columns.Add("CFDIUUID", GetType(String))
                oTransferedLoteRows.Columns.Add("RFCEmisor", GetType(String))
                oTransferedLoteRows.Columns.Add("FechaComplemento", GetType(Date)) 'Fecha del complemento de pago
                oTransferedLoteRows.Columns.Add("Status", GetType(String))
                oTransferedLoteRows.Columns.Add("Serie", GetType(String))
                oTransferedLoteRows.Columns.Add("ComplemExiste", GetType(Boolean)) 'Si existe el complemento de pago
                oTransferedLoteRows.Columns.Add("Rfcreceptor", GetType(String))
                oTransferedLoteRows.Columns.Add("NombreReceptor", GetType(String))
            End If

            ' Selects issued income documents of issuer 001 that are not cancelled and not flagged
            ' in FancComprobGeneraFisc, using the same start date and day-after end date as the
            ' invoice query.
            Dim sSQL As String = String.Format("SELECT FancIssuedAt,FancSerie,FancFolio,FancUUID,FancGrandTotal,FancStatus,'','','','','','',DependencyId,CustId,LastsupplyPayment, FmsAcronym" &
                                 " FROM CFDI33LIN LEFT OUTER JOIN Dependencies" &
                                 " ON Dependencies.CompanyId = CFDI33LIN.DependencyId" &
                                 " LEFT OUTER JOIN Formamet ON Formamet.FmsCode = CFDI33LIN.FancPaymentWayToReceive" &
                                 " WHERE FancFacturadoraId = '001' AND FancType = 'I' AND FancStatus <> 'CA' AND FancComprobGeneraFisc = 0 AND " &
                                 " DATE(FancIssuedAt) >= '{0}' AND DATE(FancIssuedAt) <= '{1}'", grdFechaInicio.DateTime.ToShortDateString, grdFechaFin.DateTime.AddDays(1).ToShortDateString)

            Dim oCFDIRows As DataTable = oBusinessLogicFact.GetDBTable("CFDI33LIN", "Folio", sSQL)

            If oCFDIRows IsNot Nothing AndAlso oCFDIRows.Rows.Count > 0 Then
                For Each oCFDIRow As DataRow In oCFDIRows.Rows
                    ' A lot row is added only when the Folio has no lot row yet and still has a
                    ' visible invoice row, so repeated folios in the CFDI result add at most one
                    ' row, filled from the invoice's RFC and Fecha with ComplemExiste False.
                    Dim oFoundRows As DataRow() = oTransferedLoteRows.Select(String.Format("Folio='{0}'", oCFDIRow.Item("Folio")))

                    If oFoundRows Is Nothing OrElse oFoundRows.Length <= 0 Then
                        Dim oInvoiceRows As DataRow() = oTable.Select(String.Format("Folio='{0}'", oCFDIRow.Item("Folio")))
                        If oInvoiceRows IsNot Nothing AndAlso oInvoiceRows.Length > 0 Then
                            Dim oNewRow As DataRow = oTransferedLoteRows.NewRow
                            oNewRow.Item("Folio") = oInvoiceRows(0).Item("Folio")
                            oNewRow.Item("RFCEmisor") = oInvoiceRows(0).Item("RFC")
                            oNewRow.Item("FechaComplemento") = oInvoiceRows(0).Item("Fecha")
                            oNewRow.Item("ComplemExiste") = False
                            oTransferedLoteRows.Rows.Add(oNewRow)
                        End If
                    End If
                Next
            End If

            ' Binding happens only when the invoice table has rows; otherwise the grid keeps its
            ' previous data source.
            If oTable IsNot Nothing Then
                If oTable.Rows.Count > 0 Then
                    oTable.TableName = "Comprobantes"
                    oTransferedLoteRows.TableName = "TransferLotes"

                    ' A DataTable can belong to just one DataSet, so both tables are renamed and
                    ' added here once per load.
                    Dim oDS As New DataSet("CFDiG")
                    oDS.Tables.Add(oTable)

                    oDS.Tables.Add(oTransferedLoteRows)

                    ' Passing False creates no constraints, so lot rows whose Folio has no
                    ' invoice, or invoices sharing a Folio, do not raise errors; the relation
                    ' links each invoice to its lot rows for the grid's detail level.
                    Dim oRelation As Object = New DataRelation("TransferLotes", oTable.Columns("Folio"), oTransferedLoteRows.Columns("Folio"), False)
                    oDS.Relations.Add(oRelation)

                    If oTable IsNot Nothing Then
                        Dim oDV As New DataView(oDS.Tables("Comprobantes"))
                        ' Rows sort by Seleccion descending, so rows with the higher Seleccion
                        ' value come first.
                        oDV.Sort = "Seleccion DESC"
                        grdFacturas.DataSource = oDV
                        grdFacturas.BestFitColumns()
                        ' Pinning the check-mark column and the first data column keeps them
                        ' visible while scrolling horizontally.
                        _invoiceSelection.CheckMarkColumn.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
                        grdFacturas.Columns(0).Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure in the chain is reported as a message, and the grid keeps whatever it
            ' showed before.
            MessageBox.Show("Ocurrió un error: " & ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Reads the UUID, Serie, Folio and FolioFactura of the focused row and launches the external
    ''' document program with the current user's login and those values, using the fixed document
    ''' alias CFDI_33_001.
    ''' </summary>
    Private Sub SendFocusedInvoiceInfo(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        Dim sArchivo As String
        Dim sSerie As String
        Dim sFicheroPDF As String

        ' A click while another guarded handler runs is ignored; the flag is restored in Finally
        ' even when the launch fails.
        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try

            ' Nothing happens when the grid is empty or no row has focus.
            If grdFacturas.RowCount > 0 Then
                If grdFacturas.GetFocusedRow IsNot Nothing Then

                    sArchivo = (TryCast(grdFacturas.GetFocusedRow, DataRowView)).Item("FancUUID").ToString
                    sSerie = (TryCast(grdFacturas.GetFocusedRow, DataRowView)).Item("Serie").ToString
                    sFicheroPDF = "CFDI_33_001"

                    Dim sFolio As String = (TryCast(grdFacturas.GetFocusedRow, DataRowView)).Item("Folio").ToString
                    Dim sFolioFactura As String = (TryCast(grdFacturas.GetFocusedRow, DataRowView)).Item("FolioFactura").ToString

                    SetProgramMessage("Recuperando el archivo de la base de datos histórica del sistema TEXTIL.")

                    ' The array order must match the numbered placeholders in the format string,
                    ' {0} for login through {6} for the folio.
                    Dim sArgs() As String = {gUsuario.Login, gUsuario.Password, "Invoices", sArchivo, sFicheroPDF, sSerie, sFolio, sFolioFactura}

                    LaunchExternalProcess("TextilImportLinCFDI_33Doc", String.Format("+login={0} +password={1} +entity={2} +fileGuid={3} +documentAlias={4} +cfdiSerie={5} +cfdiFolio={6}",
                                                                          sArgs))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al invocar la impresión del PDF: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub ExportXmlClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        ' Same guard as the print handler, so overlapping export clicks are ignored.
        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            SetProgramMessage("Exportando las facturas XML Electrónicas")
            ' A new CLS_Invoices is stored in InvoiceService on every click and receives the
            ' current check-mark selection.
            InvoiceService = New CLS_Invoices
            InvoiceService.ExportXML(_invoiceSelection)
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al exportar los archivos XML de las facturas de clientes: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub ExportPdfClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        If Not bEnableEvents Then Exit Sub

        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try
            SetProgramMessage("Exportando las facturas PDF de pagos")
            ' Same pattern as the XML export, with the outbound direction passed so the service
            ' treats the selection as issued documents.
            InvoiceService = New CLS_Invoices
            InvoiceService.ExportPDF(_invoiceSelection, CLS_ComprobanteInfo.eCFDDirection.Outbound)
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al exportar las facturas PDF de pagos: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' For each checked row, reloads the document by Id and ComprobanteBookId, skips it with a
    ''' notice if cancelled, paid or already scheduled, and otherwise marks it scheduled and saves
    ''' it.
    ''' </summary>
    Private Sub PaySelectedInvoices(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Set once any save succeeds, so the final success message appears if at least one
        ' document was scheduled, even when others were skipped.
        Dim IsPayed As Boolean = False
        Try
            Dim oBusinessLogicFact = New CLS_ComprobanteBAL

            Dim nCount As Integer
            Dim oComprobante As CLS_ComprobanteInfo

            ' With nothing checked the method exits early; Finally still hides the progress bar
            ' and clears the selection.
            If _invoiceSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna factura para ser cobrado.")
                Exit Sub
            End If

            If MessageBox.Show("Se va a proceder a la programación del pago de " & _invoiceSelection.SelectedCount.ToString & " comprobante(s).", "Pagar - Aceptar comprobante(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' The bar's maximum equals the selection count, so three checked rows take three
                ' steps; DoEvents lets it paint before the loop blocks the UI thread.
                prgPagos.Visible = True
                prgPagos.BringToFront()
                prgPagos.Reset()
                prgPagos.MaxValue = _invoiceSelection.SelectedCount
                Application.DoEvents()

                For nCount = 0 To _invoiceSelection.SelectedCount - 1

                    ' CInt throws on a DBNull Id or book id, and the outer Catch then ends the
                    ' whole loop.
                    Dim Id As Integer = CInt(TryCast(_invoiceSelection.GetSelectedRow(nCount), DataRowView).Item("Id"))
                    Dim ComprobanteBookId As Integer = CInt(TryCast(_invoiceSelection.GetSelectedRow(nCount), DataRowView).Item("ComprobanteBookId"))
                    Dim folioNumber As String = TryCast(_invoiceSelection.GetSelectedRow(nCount), DataRowView).Item("Folio").ToString
                    Dim folioSerie As String = IIf(IsDBNull(TryCast(_invoiceSelection.GetSelectedRow(nCount), DataRowView).Item("Serie")), String.Empty, TryCast(_invoiceSelection.GetSelectedRow(nCount), DataRowView).Item("Serie"))

                    'Ha sido cancelado?
                    oComprobante = New CLS_ComprobanteInfo
                    oComprobante.Id = Id
                    oComprobante.ComprobanteBookId = ComprobanteBookId

                    ' The reloaded object replaces the local one, so the checks below use stored
                    ' state rather than grid values.
                    oComprobante = oBusinessLogicFact.GetComprobante(oComprobante)

                    ' FolioSeries is set to 001 after loading, so every notice shows that series
                    ' whatever was stored.
                    oComprobante.FolioSeries = "001"

                    ' Cancelled is checked first, then paid, then already scheduled; each case
                    ' only shows a notice and the loop moves on.
                    If oComprobante.IsCancelled Then
                        MessageBox.Show("Serie: " & oComprobante.FolioSeries & (vbCrLf & "Folio: ") & oComprobante.FolioNumber & (vbCrLf & "El comprobante ya fue cancelado." & vbCrLf & "No abandonaremos la operación por esta puerca razón."), "Cuidadooooooo!!!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If oComprobante.IsPaid Then
                            MessageBox.Show("Serie: " & oComprobante.FolioSeries & (vbCrLf & "Folio: ") & oComprobante.FolioNumber & (vbCrLf & "El comprobante ya fue pagado." & vbCrLf & "No abandonaremos la operación por esta puerca razón."), "Cuidadooooooo!!!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            If oComprobante.IsProgramado Then
                                MessageBox.Show("Serie: " & oComprobante.FolioSeries & (vbCrLf & "Folio: ") & oComprobante.FolioNumber & (vbCrLf & "El comprobante ya fue programado para pago." & vbCrLf & "No abandonaremos la operación por esta puerca razón."), "Cuidadooooooo!!!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                oComprobante.IsProgramado = True
                                ' Only a positive return counts as success; then the grid row's
                                ' IsScheduled is set to 1, and otherwise the row is left unchanged
                                ' without a message.
                                If oBusinessLogicFact.PagaComprobante(oComprobante) > 0 Then
                                    TryCast(_invoiceSelection.GetSelectedRow(nCount), DataRowView).Item("IsScheduled") = 1
                                    IsPayed = True
                                End If
                            End If
                        End If
                    End If

                    ' The bar advances for every selected row, skipped ones included, so it
                    ' reaches its maximum when the loop ends.
                    prgPagos.PerformStep()
                    Me.Refresh()

                Next

                prgPagos.Visible = False
                If IsPayed Then
                    MessageBox.Show("La programación de pago de la(s) factura(s) fue realizada satisfactoriamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error al proceder a la programación de pago de la(s) factura(s):" & ex.Message)
        Finally
            prgPagos.Visible = False
            ' The selection is cleared after every run, whether it succeeded, was declined or
            ' failed, so the next run starts with nothing checked.
            _invoiceSelection.ClearSelection()
        End Try
    End Sub

End Class
