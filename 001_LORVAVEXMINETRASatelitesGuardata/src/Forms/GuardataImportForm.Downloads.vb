' Handles the ribbon commands and grid events of the import form: it toggles the grid's filter
' row, find panel and preview, exports and prints, writes the selected documents' XML,
' cancellation receipts or attached PDFs to a chosen folder, and cancels the selected documents.
' The longer handlers share the bEnableEvents flag as a reentrancy guard, along with the wait
' cursor, and both are restored in Finally. Those handlers act on rows checked in
' TempGridCheckMarksSelection only when at least one row, but not every row, is checked. When the
' grouping control's focused row changes, entries of m_gMaestraList are filtered by group,
' sign-adjusted and bound to the grid. A column is added for each dtImpuestos column the grid
' lacks, and the unbound-data handler fills those columns from dtFacturasImpuestos using the names
' kept in columnasNuevas.
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports CFDLib.v3_3.Comprobante
Imports System.IO
Imports System.Globalization
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Classes
Imports CFDLib.Bussines

Namespace Forms
Partial Public Class GuardataImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


    Private Sub FiltrarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FiltrarBarButtonItem.ItemClick
        ' Flips the auto-filter row on each click, so the button works as a toggle.
        Me.ImportGrid1View.OptionsView.ShowAutoFilterRow = Not Me.ImportGrid1View.OptionsView.ShowAutoFilterRow
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If Me.ImportGrid1View.IsFindPanelVisible Then
            Me.ImportGrid1View.HideFindPanel()
        Else
            Me.ImportGrid1View.ShowFindPanel()
        End If
    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        ' Exports the grid control to an Excel file and opens it through the shared helper.
        LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.ImportGrid2Control1)

    End Sub

    Private Sub PrintPreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarButtonItem.ItemClick
        Me.ImportGrid1View.ShowPrintPreview()
    End Sub

    Private Sub DownloadXMLBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DownloadXMLBarButtonItem.ItemClick
        ' bEnableEvents blocks a second run while this one is in progress. A click that arrives
        ' while the flag is False does nothing.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' A fresh business object is created for each run, and the same instance then
                ' fetches the XML for every selected row.
                m_gMaestraBAL = New CLS_gMaestraBAL

                If TempGridCheckMarksSelection IsNot Nothing Then
                    ' Only a partial selection proceeds. With nothing checked, or with every row
                    ' checked, the handler silently does nothing.
                    If TempGridCheckMarksSelection.SelectedCount > 0 AndAlso Not TempGridCheckMarksSelection.IsSelectedAll Then
                        ' A cancelled dialog or an empty SelectedPath stops the
                        ' download.
                        Dim _path As String = If(FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK, FolderBrowserDialog1.SelectedPath, String.Empty)

                        If Not String.IsNullOrEmpty(_path) Then
                            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                Dim oInfo As CLS_gMaestraInfo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_gMaestraInfo)
                                If oInfo IsNot Nothing Then
                                    ' The XML is loaded from the store by ID rather than taken
                                    ' from the grid row, and the fetched text is kept on the row
                                    ' object.
                                    oInfo.XML = m_gMaestraBAL.GetXML(oInfo.ID)
                                    Dim xmlDoc As New Xml.XmlDocument

                                    ' LoadXml throws on malformed text. The Catch then ends the
                                    ' whole loop, so files already written stay on disk and later
                                    ' rows are skipped.
                                    xmlDoc.LoadXml(oInfo.XML.Trim)
                                    ' Each file is named after the row's uuid, so two selected
                                    ' rows with the same uuid write to one file and the last row
                                    ' wins.
                                    xmlDoc.Save(Path.Combine(_path, String.Format("{0}.xml", oInfo.uuid)))

                                    ' Records a log entry named from Serie and Folio for every
                                    ' file written, e.g. Serie "A" and Folio "15" give "A15.xml".
                                    CLS_BitacoraBAL.PushBitacora("Descargas de XML", String.Format("{0}{1}.xml", oInfo.Serie, oInfo.Folio), "", 0, "Descarga OK", oInfo.Origen, "")
                                End If
                            Next

                            ' This message appears after the loop whether or not any row produced
                            ' a file.
                            MessageBox.Show("Archivos descargados")
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any failure is shown with its stack trace in an information box and is not
                ' rethrown. The Finally block still restores the flag and the cursor.
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub DownloadAcuseCanceladoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DescargarAcuseCanceladoBarButtonItem.ItemClick
        ' Uses the same guard, selection rule and folder prompt as the XML download, but writes
        ' the cancellation receipt stored on the row.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                m_gMaestraBAL = New CLS_gMaestraBAL

                If TempGridCheckMarksSelection IsNot Nothing Then
                    If TempGridCheckMarksSelection.SelectedCount > 0 AndAlso Not TempGridCheckMarksSelection.IsSelectedAll Then
                        Dim _path As String = If(FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK, FolderBrowserDialog1.SelectedPath, String.Empty)

                        If Not String.IsNullOrEmpty(_path) Then
                            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                Dim oInfo As CLS_gMaestraInfo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_gMaestraInfo)
                                If oInfo IsNot Nothing Then
                                    ' Rows that are not cancelled get their own warning, and the
                                    ' loop continues with the next row.
                                    If oInfo.Cancelado Then
                                        ' A DBNull receipt is treated as empty text, so both
                                        ' DBNull and an empty string lead to the "no receipt"
                                        ' message.
                                        If If(IsDBNull(oInfo.AcuseCancelado), "", oInfo.AcuseCancelado) <> "" Then
                                            Dim xmlDoc As New Xml.XmlDocument

                                            xmlDoc.LoadXml(oInfo.AcuseCancelado.Trim)
                                            ' The receipt is saved as "AC_" plus the uuid, which
                                            ' keeps it apart from the document XML written by the
                                            ' other download.
                                            xmlDoc.Save(Path.Combine(_path, String.Format("AC_{0}.xml", oInfo.uuid)))

                                            CLS_BitacoraBAL.PushBitacora("Descargas de XML", String.Format("{0}{1}.xml", oInfo.Serie, oInfo.Folio), "", 0, "Descarga OK", oInfo.Origen, "")

                                        Else
                                            MessageBox.Show("El comprobante no tiene Acuse de Cancelación.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    Else
                                        MessageBox.Show("El comprobante " & oInfo.uuid & " no esta cancelado por lo que no se pudo descargar el acuse", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If
                            Next

                            ' This message is shown even if every selected row was skipped with a
                            ' warning.
                            MessageBox.Show("Archivos descargados")
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub DownloadPDFBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DownloadPDFBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If TempGridCheckMarksSelection IsNot Nothing Then
                    If TempGridCheckMarksSelection.SelectedCount > 0 AndAlso Not TempGridCheckMarksSelection.IsSelectedAll Then
                        Dim _path As String = If(FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK, FolderBrowserDialog1.SelectedPath, String.Empty)
                        ' Counts only the PDFs actually written, and that count chooses between
                        ' the two closing messages.
                        Dim cuenta As Integer = 0
                        If Not String.IsNullOrEmpty(_path) Then
                            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                Dim oInfo As CLS_gMaestraInfo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_gMaestraInfo)
                                If oInfo IsNot Nothing Then
                                    ' Rows with IdPDF of zero or less have no attachment and are
                                    ' skipped without any message.
                                    If oInfo.IdPDF > 0 Then
                                        Dim PDF As New eBook.EntityObjects.CLS_FileAttachInfo
                                        Dim GuardataBAL As New eBook.BusinessLayer.CLS_FileAttach
                                        ' The attachment is fetched by IdPDF. The object created
                                        ' just above is replaced by the result.
                                        PDF = GuardataBAL.GetFileAttach(oInfo.IdPDF, True)

                                        If PDF IsNot Nothing Then
                                            ' A returned attachment whose Id is not positive
                                            ' counts as not found and is neither written nor
                                            ' counted.
                                            If PDF.Id > 0 Then
                                                Dim ruta As String = String.Empty
                                                ' The file keeps its stored FileName, so two
                                                ' attachments with the same name overwrite each
                                                ' other in the chosen folder.
                                                ruta = Path.Combine(_path, PDF.FileName)

                                                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.WriteFile(ruta, PDF.FileData)
                                                CLS_BitacoraBAL.PushBitacora("Descargas de PDF", String.Format("{0}{1}.xml", oInfo.Serie, oInfo.Folio), "", 0, "Descarga OK", oInfo.Origen, "")
                                                cuenta += 1
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' For example, three selected rows with only two valid attachments
                            ' report "Se descargaron 2 pdf". Zero written shows the not-found
                            ' message.
                            If cuenta > 0 Then
                                MessageBox.Show(String.Format("Se descargaron {0} pdf", cuenta))
                            Else
                                MessageBox.Show("No se encontraron pdf relacionados a los archivos seleccionados.")
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid whenever the grouping control's focused row changes. The grid is cleared
    ''' first, so it stays empty when there is no data or no group selected.
    ''' </summary>
    Private Sub CtrL_GeneralAgrupaciones1_FocuserRowChanged(sender As Object, e As EventArgs) Handles CtrL_GeneralAgrupaciones1.FocuserRowChanged
        Try
            ImportGrid2Control1.DataSource = Nothing
            If m_gMaestraList IsNot Nothing AndAlso m_gMaestraList.Count > 0 Then
                If CtrL_GeneralAgrupaciones1.AgrupacionIdList IsNot Nothing AndAlso CtrL_GeneralAgrupaciones1.AgrupacionIdList.Count > 0 Then
                    Cursor = Cursors.WaitCursor
                    ' Checked rows are cleared because the row set is about to be replaced.
                    TempGridCheckMarksSelection.ClearSelection()
                    If CtrL_GeneralAgrupaciones1.AgrupacionIdList.Count = 0 Then
                        ExportarZalbenobarButtonItem.Enabled = False
                        TrabajadoresZalbenobarButtonItem.Enabled = False
                    End If

                    ' Entries are gathered group by group in the order of AgrupacionIdList. The
                    ' adjustments below change the objects held in m_gMaestraList directly, so the
                    ' changes remain for later focus changes.
                    Dim displayList As New List(Of CLS_gMaestraInfo)
                    Dim Origen As String = String.Empty
                    Dim TipoComprobante As String = String.Empty
                    For Each agrupacionId As Integer In CtrL_GeneralAgrupaciones1.AgrupacionIdList
                        Dim filteredList As List(Of CLS_gMaestraInfo) = m_gMaestraList.FindAll(Function(x) x.AgrupacionId = agrupacionId)
                        If filteredList IsNot Nothing AndAlso filteredList.Count > 0 Then
                            For Each gMaestraInfo As CLS_gMaestraInfo In filteredList

                                ' The button state is reset for every entry, so the state left
                                ' after the loop depends only on the last entry processed. A
                                ' payroll "egreso" entry enables TrabajadoresZalbenobarButtonItem,
                                ' and any other entry disables both buttons.
                                If gMaestraInfo.Origen.Trim = "Recibos de Nómina" And String.Equals(gMaestraInfo.TipoComprobante, "egreso") Then
                                    TrabajadoresZalbenobarButtonItem.Enabled = True
                                Else
                                    ExportarZalbenobarButtonItem.Enabled = False
                                    TrabajadoresZalbenobarButtonItem.Enabled = False
                                End If

                                'Si el CFDI es de Clientes y es Ingreso se mantiene
                                If String.Compare(gMaestraInfo.Origen, "Clientes") = 0 _
                                    AndAlso gMaestraInfo.TipoComprobante = "ingreso" Then
                                    gMaestraInfo.Total = gMaestraInfo.Total

                                    'Si el CFDI es de RH y es Egreso se muestra negativo
                                ElseIf String.Compare(gMaestraInfo.Origen, "Recibos de Nómina") = 0 _
                                    AndAlso gMaestraInfo.TipoComprobante = "egreso" Then

                                    ' Payroll "egreso" totals are converted by the exchange rate
                                    ' and negated. A TipoDeCambio of zero or less counts as 1,
                                    ' e.g. Total 100 with rate 20 gives -2000, and with rate 0
                                    ' gives -100.
                                    gMaestraInfo.Total = gMaestraInfo.Total * If(gMaestraInfo.TipoDeCambio > 0, gMaestraInfo.TipoDeCambio, CDbl(1)) * -1
                                Else
                                    ' All other entries have Total, Subtotal and Iva forced
                                    ' negative without converting currency, e.g. 50 becomes -50,
                                    ' while -50 stays -50.
                                    gMaestraInfo.Total = IIf(gMaestraInfo.Total < 0, gMaestraInfo.Total, gMaestraInfo.Total * -1)
                                    gMaestraInfo.Subtotal = IIf(gMaestraInfo.Subtotal < 0, gMaestraInfo.Subtotal, gMaestraInfo.Subtotal * -1)
                                    gMaestraInfo.Iva = IIf(gMaestraInfo.Iva < 0, gMaestraInfo.Iva, gMaestraInfo.Iva * -1)
                                End If

                                If gMaestraInfo.Cancelado Then
                                    ' Cancelled entries are marked not valid before they are
                                    ' shown.
                                    gMaestraInfo.IsValid = False
                                End If
                                displayList.Add(gMaestraInfo)
                                ' Origen and TipoComprobante keep only the values of the last
                                ' entry added, and those values decide the column layout below.
                                Origen = gMaestraInfo.Origen
                                TipoComprobante = gMaestraInfo.TipoComprobante.Trim.ToUpper()
                            Next
                        End If
                    Next
                    ' With no entries found, Origen stays empty, and the layout and column
                    ' visibility are left as they were.
                    If Not String.IsNullOrEmpty(Origen) Then
                        VerifyGridLayout(Origen)

                        ' Payment documents show the payment date and amount in place of the
                        ' total, currency, version and payment-method columns.
                        If TipoComprobante = "PAGO" Then
                            Me.FechaPagoGridColumn.Visible = True

                            Me.TotalGridColumn.Visible = False
                            Me.MonedaGridColumn.Visible = False
                            Me.VersionGridColumn.Visible = False
                            Me.FormaDePagoGridColumn.Visible = False
                            Me.MetodoDePagoGridColumn.Visible = False
                            Me.MontoPagoGridColumn.Visible = True
                        Else
                            ' For payroll, FechaPagoGridColumn keeps whatever visibility it
                            ' already had. For every other origin it is hidden.
                            If Not String.Equals(Origen, "Recibos de Nómina".Trim) Then
                                Me.FechaPagoGridColumn.Visible = False
                            End If
                            Me.TotalGridColumn.Visible = True
                            Me.MonedaGridColumn.Visible = True
                            Me.VersionGridColumn.Visible = True
                            Me.FormaDePagoGridColumn.Visible = True
                            Me.MetodoDePagoGridColumn.Visible = True
                            Me.MontoPagoGridColumn.Visible = False
                        End If

                    End If

                    ImportGrid2Control1.DataSource = displayList
                    ImportGrid1View.ExpandAllGroups()

                    SetProgramMessage(" Cargando Impuestos...")
                    ' Adds one grid column for each tax column in dtImpuestos whose name does not
                    ' match any existing FieldName.
                    For Each col As System.Data.DataColumn In dtImpuestos.Columns
                        Dim count As Integer = Me.ImportGrid1View.Columns.Count
                        Dim diferentes As Integer = 0
                        For Each _col As DevExpress.XtraGrid.Columns.GridColumn In Me.ImportGrid1View.Columns
                            If col.ColumnName <> _col.FieldName Then
                                diferentes = diferentes + 1
                            End If
                        Next

                        ' The column is new only when no existing grid column shares its name,
                        ' e.g. 12 grid columns with none named after it give diferentes = 12 =
                        ' count.
                        If diferentes = count Then
                            Dim newCol As DevExpress.XtraGrid.Columns.GridColumn = ImportGrid1View.Columns.AddField(col.ColumnName)
                            newCol.Name = col.ColumnName
                            newCol.Caption = col.ColumnName
                            newCol.Visible = True
                            newCol.FieldName = col.ColumnName
                            ' The new column is unbound. Its decimal values come from
                            ' ImportGrid1View_CustomUnboundColumnData, and its footer shows their
                            ' sum as currency.
                            newCol.UnboundType = DevExpress.Data.UnboundColumnType.Decimal
                            newCol.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                            newCol.DisplayFormat.FormatString = "c2"

                            newCol.SummaryItem.FieldName = newCol.FieldName
                            newCol.SummaryItem.DisplayFormat = "{0:C}"
                            newCol.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum

                            AddHandler ImportGrid1View.CustomUnboundColumnData, AddressOf Me.ImportGrid1View_CustomUnboundColumnData
                            ' The name is recorded so the unbound-data handler answers only for
                            ' columns added here.
                            columnasNuevas.Add(newCol.FieldName)
                        End If
                    Next
                End If

            End If

        Catch ex As Exception
            ' Errors are reported and swallowed. The cursor is reset in Finally, and this handler
            ' does not touch bEnableEvents.
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Supplies the values of the added tax columns. It looks up the rows of dtFacturasImpuestos
    ''' that match the grid row's ID and the column's name.
    ''' </summary>
    Private Sub ImportGrid1View_CustomUnboundColumnData(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs)
        If columnasNuevas.Contains(e.Column.FieldName) Then
            Dim filteredDt As DataRow() = Nothing
            If e.IsGetData Then

                Dim info As CLS_gMaestraInfo = e.Row

                If Not IsDBNull(info) Then
                    ' For example, ID 42 in column "ISR" builds the filter "ID= 42 AND IMP='ISR'".
                    filteredDt = dtFacturasImpuestos.Select("ID= " & info.ID & " AND IMP='" & e.Column.FieldName.Trim & "'")
                End If
                If filteredDt.Count > 0 Then
                    ' Only the first matching row's IMPORTE is used. When nothing matches, e.Value
                    ' is left unset for that cell.
                    e.Value = Convert.ToDecimal(filteredDt(0).Item("IMPORTE").ToString)
                End If
            End If

        End If
    End Sub

    Private Sub ShowCancelledBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ShowCancelledBarButtonItem.ItemClick
        ' Flips the flag and relabels the button so the caption names the next action.
        If m_IsCancelledVisible Then
            m_IsCancelledVisible = False
            ShowCancelledBarButtonItem.Caption = "Mostrar canceladas"
        Else
            m_IsCancelledVisible = True
            ShowCancelledBarButtonItem.Caption = "Ocultar canceladas"
        End If
        ' Runs the search button's click handler again after the flag has changed.
        SearchSimpleButton.PerformClick()
    End Sub

    Private Sub ImportGrid1View_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles ImportGrid1View.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Negative handles are skipped, so only data rows are styled.
        If (e.RowHandle >= 0) Then

            Dim Valor As Boolean
            ' Reads the Cancelado cell through the column named "Cancelado". Cancelled rows are
            ' painted with a Salmon to SeaShell background.
            Valor = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("Cancelado")))
            If Valor = True Then
                e.Appearance.BackColor = System.Drawing.Color.Salmon
                e.Appearance.BackColor2 = System.Drawing.Color.SeaShell
            End If
        End If
    End Sub


    Private Sub ImportGrid1View_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles ImportGrid1View.CustomColumnDisplayText
        Dim nfi As Globalization.NumberFormatInfo
        ' An en-US culture fixes the currency symbol and separators regardless of the machine's
        ' regional settings. The number format is cloned so that setting the negative pattern
        ' stays local to this format.
        Dim invariantInfo As System.Globalization.CultureInfo = CultureInfo.CreateSpecificCulture("en-US")
        nfi = invariantInfo.NumberFormat.Clone()

        nfi.CurrencyNegativePattern = 14

        ' The text is built for every cell, but it is applied only to the Total, Subtotal and Iva
        ' columns, with two decimals.
        Dim moneyString As String = String.Format(nfi, "{0:C2}", e.Value)

        If e.Column.FieldName = "Total" Or e.Column.FieldName = "Subtotal" Or e.Column.FieldName = "Iva" Then
            e.DisplayText = moneyString
        End If
    End Sub


    Private Sub ShowInfoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ShowInfoBarButtonItem.ItemClick
        ' Toggles preview rows on and off in the grid.
        If ImportGrid1View.OptionsView.ShowPreview Then
            ImportGrid1View.OptionsView.ShowPreview = False
        Else
            ImportGrid1View.OptionsView.ShowPreview = True
        End If
    End Sub

    Private Sub CancelarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelarBarButtonItem.ItemClick
        ' Uses the same guard, cursor and partial-selection rule as the downloads, and asks for
        ' confirmation once before any row is cancelled.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If TempGridCheckMarksSelection IsNot Nothing Then
                    If TempGridCheckMarksSelection.SelectedCount > 0 AndAlso Not TempGridCheckMarksSelection.IsSelectedAll Then

                        Dim maestra As New CLS_gMaestraBAL

                        If MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = _
                            Windows.Forms.DialogResult.Yes Then
                            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                Dim info As CLS_gMaestraInfo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_gMaestraInfo)

                                If Not info Is Nothing Then
                                    Dim RFC As String = info.Informacion
                                    ' The company RFC is fetched again for each row and compared
                                    ' with the row's issuer RFC in uppercase.
                                    Dim RFCEmisor As String = New CLS_CompaniaBAL().GetCompaniaInfo().Rfc.ToUpper()
                                    If RFCEmisor <> info.RFCEmisor.ToUpper Then
                                        MessageBox.Show($"No se puede cancelar facturas que no han sido emitidas con el RFC: {RFCEmisor}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        ' The first row from another issuer ends the whole run, so
                                        ' rows already cancelled stay cancelled and later rows are
                                        ' skipped. Finally still runs after Exit Sub.
                                        Exit Sub
                                    End If

                                    ' Without the cancel permission, the row is skipped silently.
                                    If GuardataPermissions(GUARDAT_ACCESS.PERMITIR_CANCELAR) Then

                                        Dim handlerCFDLib As New FacturaHandler

                                        Dim _uuids As String() = {info.uuid}

                                        Dim Response As String = ""
                                        info.XML = maestra.GetXML(info.ID)

                                        ' The stored XML is sent to the cancellation call, and the
                                        ' returned text is kept on the row as its receipt.
                                        Response = handlerCFDLib.ComercioDigitalCancelaCFDI(info.XML)

                                        info.AcuseCancelado = Response

                                        ' The row counts as cancelled only if a response came
                                        ' back, but it is marked not valid and labelled
                                        ' "Cancelado" either way before being saved.
                                        info.Cancelado = Not String.IsNullOrEmpty(Response)
                                        info.IsValid = False
                                        info.Informacion = "Cancelado"
                                        maestra.Save(info, Nothing, Nothing)
                                        CLS_BitacoraBAL.PushBitacora("Canceladas", String.Format("{0}{1}.xml", info.Serie, info.Folio), "", 0, "Cancelada OK", info.Origen, "")
                                    End If
                                End If

                            Next
                            ' The flag is opened briefly around the refresh call and closed again
                            ' afterwards, so Finally stays the point where it is finally restored.
                            bEnableEvents = True
                            SearchSimpleButton_Click(Me, New EventArgs)
                            bEnableEvents = False
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

End Class
End Namespace
