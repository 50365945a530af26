' Handlers that act on the rows ticked through _checkMarksSelection over the gvCommon grid view.
' The export handler copies the visible columns of the ticked rows into a new DataTable, saves it
' to the file the user picks and opens that file. The reference handler asks for a text, writes it
' into each ticked row, and sends all the collected folios in one CLS_ComprobanteBAL update. Both
' read the ticked rows by index, so the selection must be filled before either runs.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public NotInheritable Class CfdiImportRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' The columns of the export table are built first, then one row is added per ticked item. Any
    ''' exception is shown in a message box and is not passed on.
    ''' </summary>
    Private Sub ExportSelectedToExcel(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim sf As SaveFileDialog
        Dim columnName As DevExpress.XtraGrid.Columns.GridColumn
        Dim SelectedFileName As String

        Try
            If _checkMarksSelection.SelectedCount > 0 Then
                sf = New SaveFileDialog
                ' If the dialog is cancelled, the name stays empty and the export below is
                ' skipped.
                SelectedFileName = String.Empty
                'Establece el filtro y muestra el dialogo
                sf.Filter = ncPHR1240
                If (sf.ShowDialog() = DialogResult.OK) Then
                    SelectedFileName = System.IO.Path.GetDirectoryName(sf.FileName)
                End If

                If String.IsNullOrEmpty(SelectedFileName) = False Then

                    ' The table is rebuilt on every export, so its columns follow the grid's
                    ' current visible columns in their display order.
                    _exportTable = New DataTable

                    For Each columnName In gvCommon.VisibleColumns
                        Select Case columnName.FieldName
                            ' Column ncPRH0040 is left out. "op1" is stored under ncPRH0075 with
                            ' the type resolved from ncPRH1166. The row loop must use the same
                            ' mapping, because the DataRow indexer throws on a column name the
                            ' table lacks.
                            Case ncPRH0040
                            Case "op1"
                                _exportTable.Columns.Add(ncPRH0075, Type.GetType(ncPRH1166))
                            Case Else
                                _exportTable.Columns.Add(columnName.FieldName, columnName.ColumnType)
                        End Select
                    Next

                    For i As Integer = 0 To _checkMarksSelection.SelectedCount - 1
                        Dim dr As DataRow

                        dr = _exportTable.NewRow()
                        ' FindRow turns the selected row object into the view row handle that
                        ' GetRowCellValue needs.
                        Dim rowHandle As Integer = gvCommon.FindRow(_checkMarksSelection.GetSelectedRow(i))

                        For Each GridColumn As DevExpress.XtraGrid.Columns.GridColumn In gvCommon.VisibleColumns
                            Select Case GridColumn.FieldName
                                Case ncPRH0040
                                Case "op1"
                                    ' An empty op1 value is copied as it is, "0" becomes
                                    ' ncPHR0958, and any other value becomes the ncPRH0075 text.
                                    If String.IsNullOrEmpty(CStr(gvCommon.GetRowCellValue(rowHandle, GridColumn.FieldName))) Then
                                        dr(ncPRH0075) = gvCommon.GetRowCellValue(rowHandle, GridColumn.FieldName)
                                    Else
                                        If gvCommon.GetRowCellValue(rowHandle, GridColumn.FieldName) = "0" Then
                                            dr(ncPRH0075) = ncPHR0958
                                        Else
                                            dr(ncPRH0075) = ncPRH0075
                                        End If
                                    End If
                                Case Else
                                    dr(GridColumn.FieldName) = gvCommon.GetRowCellValue(rowHandle, GridColumn.FieldName)
                            End Select
                        Next

                        _exportTable.Rows.Add(dr)
                    Next

                    ' The save uses the full path from the dialog, not the directory held in
                    ' SelectedFileName.
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(_exportTable, sf.FileName)
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.OpenExcelFile(sf.FileName)
                End If
            Else
                MessageBox.Show(ncPHR1329, ncPHR0349, MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, ncPHR1328, MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a reference and a Yes/No confirmation, then writes the reference into each ticked
    ''' row and updates the database once with the joined folio list.
    ''' </summary>
    Private Sub AssignReferenceToSelected(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim referencia As String
        Dim folios As String
        Dim folio As String
        Dim total As Integer

        Try
            ' InputBox returns an empty string on cancel, so cancelling stops here before anything
            ' changes.
            referencia = InputBox(StringResources.GetString(-254472141), StringResources.GetString(-254475821), String.Empty, -1, -1)
            If String.IsNullOrEmpty(referencia) Then
                Exit Sub
            End If

            If _checkMarksSelection.SelectedCount = 0 Then
                MessageBox.Show(StringResources.GetString(-254471188))
                Exit Sub
            End If

            folio = String.Empty
            folios = String.Empty
            total = _checkMarksSelection.SelectedCount

            If MessageBox.Show(StringResources.GetString(-254471258) & total.ToString() & StringResources.GetString(-254463145), StringResources.GetString(-254475529), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                prgProceso.Visible = True

                Dim comprobanteBAL As New CLS_ComprobanteBAL

                For i As Integer = 0 To _checkMarksSelection.SelectedCount - 1
                    prgProceso.Description = String.Format(StringResources.GetString(-254471269), (i + 1).ToString(), _checkMarksSelection.SelectedCount.ToString())
                    ' DoEvents lets the progress bar repaint while the loop runs on the UI thread.
                    Application.DoEvents()

                    folio = CStr(TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView).Item(StringResources.GetString(-254456966)))

                    ' The first folio is wrapped in one resource string on both sides. Later
                    ' folios get a separator string before them and the wrapper after them. With
                    ' wrapper q and separator s, folios A and B give qAqsBq.
                    If String.IsNullOrEmpty(folios) Then
                        folios = StringResources.GetString(-254449229) & folio & StringResources.GetString(-254449229)
                    Else
                        folios = folios & StringResources.GetString(-254449269) & folio & StringResources.GetString(-254449229)
                    End If

                    prgProceso.PerformStep()
                    Application.DoEvents()

                    ' The grid row shows the new reference before the database update runs, so if
                    ' that update fails the rows still show it.
                    TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView).Item(StringResources.GetString(-254475821)) = referencia
                Next

                comprobanteBAL.UpdateReferencia(folios, referencia)
                prgProceso.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(StringResources.GetString(-254471354) & ex.Message)
        Finally
            ' Finally also runs on the early Exit Sub paths, so the ticks are cleared even after a
            ' cancel or an empty selection.
            prgProceso.Visible = False
            _checkMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub OnRibbonClick(sender As Object, e As EventArgs) Handles RibbonControl.Click

    End Sub

    Private Sub OnFormLoaded(sender As Object, e As EventArgs)

    End Sub
End Class
