' Event handlers for a DIOT report form: loading the form, searching invoices for a chosen month,
' building the DIOT, exporting it as a batch text file or Excel sheet, coloring grid rows, showing
' a selected invoice's XML, and including or excluding records. The search and generate handlers
' read the year and month from the combo boxes, set the shared Period text, then hand LoadData,
' with a format word of "pagos" or "DIOT", on a new Thread to Callback.RunMethod. Both exports
' depend on dtDiot already holding rows, and the row-style handlers read dtFacturasDiot and
' dsComercioExterior, so all of them rely on a prior load having filled that shared state.
Imports System.Threading
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Data.DatasetSATTableAdapters
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Namespace Forms.DIOT
Partial Public Class DiotReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on FacturasGridView_RowStyle can attach to
    ''' it; ShowXMLBarButtonItem_ItemClick also reads its selection.
    ''' </summary>
    Private WithEvents FacturasGridView As DevExpress.XtraGrid.Views.Grid.GridView

    Private Sub DiotReportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' An exception from either LoadControls or GetConfig is shown in a message box, and the
        ' form stays open.
        Try
            LoadControls()
            GetConfig()

        Catch ex As Exception
            MessageBox.Show($"DiotReportForm_Load: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
        Try
            Dim format As String = "pagos"
            ' EditValue is converted to Integer implicitly, so a non-numeric value throws and is
            ' reported by the Catch below.
            Dim year As Integer = YearsComboBoxEdit.EditValue
            ' SelectedIndex is zero-based, so adding 1 turns it into a calendar month: index 0
            ' gives 1 and index 11 gives 12.
            Dim month As Integer = MonthsComboBoxEdit.SelectedIndex + 1

            ' Built from the display text of both combos, so a month shown as "Marzo" with year
            ' 2023 yields "Marzo de 2023".
            Period = $"{MonthsComboBoxEdit.Text} de {YearsComboBoxEdit.Text}"

            OperacionTabPane.SelectedPage = FacturasTabNavigationPage
            ' The buttons stay disabled until the DIOT is built (its UPDATEDIOT step enables them).
            DisableButtons()

            ' The lambda captures the local year, month and format values, so the worker thread
            ' never reads the combo boxes itself.
            Callback.RunMethod(New Thread(Sub() LoadData(year, month, format)))

        Catch ex As Exception
            MessageBox.Show($"SearchSimpleButton_Click: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the same year and month inputs as the search, but passes "DIOT" to LoadData; it
    ''' neither switches tabs nor disables buttons.
    ''' </summary>
    Private Sub GenerateDIOTButtonItem_ItemClick_1(sender As Object, e As ItemClickEventArgs) Handles GenerateDIOTButtonItem.ItemClick
        Try
            Dim nounelem As String = "DIOT"
            Dim pYear As Integer = YearsComboBoxEdit.EditValue
            Dim pMonth As Integer = MonthsComboBoxEdit.SelectedIndex + 1

            Period = $"{MonthsComboBoxEdit.Text} de {YearsComboBoxEdit.Text}"

            Callback.RunMethod(New Thread(Sub() LoadData(pYear, pMonth, nounelem)))

        Catch ex As Exception
            MessageBox.Show($"GenerateDIOTButtonItem_ItemClick_1: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SaveBatchBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBatchBarButtonItem.ItemClick
        Try
            ' A dtDiot that is Nothing and one with no rows get the same error message, so no save
            ' dialog opens.
            If dtDiot IsNot Nothing AndAlso dtDiot.Rows.Count > 0 Then
                Dim filePath As String = CLS_FileAccess.PerformSaveFileDialog("Guardar archivo",
                                                                              "Documentos de texto (*.txt)|*.txt",
                                                                              ".txt",
                                                                              $"{FileName}.txt")

                ' An empty or Nothing path from the dialog skips the export entirely.
                If Not String.IsNullOrEmpty(filePath) Then
                    Callback.RunMethod(New Thread(Sub() SaveBatch(filePath)))
                End If
            Else
                MessageBox.Show($"No se encontrarón Facturas validas para generar el archivo Batch", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show($"SaveBatchBarButtonItem_ItemClick: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SaveExcelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveExcelBarButtonItem.ItemClick
        Try

            ' Uses the same guard as the batch export, checking dtDiot rather than the invoice
            ' table.
            If dtDiot IsNot Nothing AndAlso dtDiot.Rows.Count > 0 Then
                Dim filePath As String = CLS_FileAccess.PerformSaveFileDialog("Guardar archivo",
                                                                              "Libro de Excel (*.xls)|*.xls",
                                                                              ".xls",
                                                                              $"{FileName}.xls")

                If Not String.IsNullOrEmpty(filePath) Then
                    Callback.RunMethod(New Thread(Sub() SaveExcel(filePath, True)))
                End If
            Else
                MessageBox.Show($"No se encontrarón Facturas validas para generar el archivo excel", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show($"SaveExcelBarButtonItem_ItemClick: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FacturasGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles FacturasGridView.RowStyle
        Try
            ' Skips styling until invoices are loaded; a non-negative RowHandle limits the check
            ' to data rows, since DevExpress uses negative handles for group and special rows.
            If dtFacturasDiot IsNot Nothing AndAlso dtFacturasDiot.Rows.Count > 0 Then
                ' The cell value is compared late-bound with 1. The empty Catch below means any
                ' failure leaves the row's default appearance, and painting continues.
                If e.RowHandle >= 0 AndAlso FacturasGridView.GetRowCellValue(e.RowHandle, "HasError") = 1 Then
                    e.Appearance.BackColor = Color.Salmon
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub ComercioExteriorGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles ComercioExteriorGridView.RowStyle
        Try
            If dsComercioExterior IsNot Nothing AndAlso dsComercioExterior.Tables.Count > 0 AndAlso dsComercioExterior.Tables(0).Rows.Count > 0 Then
                ' Mirrors the invoice grid, but here the rows painted salmon are the ones whose
                ' Aplica equals 0.
                If e.RowHandle >= 0 AndAlso ComercioExteriorGridView.GetRowCellValue(e.RowHandle, "Aplica") = 0 Then
                    e.Appearance.BackColor = Color.Salmon
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub ShowXMLBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ShowXMLBarButtonItem.ItemClick
        Try
            Dim selectedRows() As Integer = FacturasGridView.GetSelectedRows()

            ' Exactly one selected row is required: more than one gets the message here, and none
            ' falls through to the final Else.
            If selectedRows IsNot Nothing AndAlso selectedRows.Length > 1 Then
                MessageBox.Show($"Debe seleccionar solo un registro para poder visualizarlo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf selectedRows IsNot Nothing AndAlso selectedRows.Length = 1 Then
                Dim UUID As String = FacturasGridView.GetRowCellValue(selectedRows(0), "UUID").ToString()

                If Not String.IsNullOrEmpty(UUID.Trim) Then
                    Using frm As New XmlViewForm
                        Dim gMaestraInfo As New CLS_gMaestraInfo
                        Dim gMaestraBAL As New CLS_gMaestraBAL

                        ' The XML source depends on configuration: when OriginCFDI equals
                        ' defaultOrigin, gMaestraBAL.GetXML is used; otherwise
                        ' DIOT_BAL.getXMLAuditaNet is used.
                        If configInfo.configGeneral.OriginCFDI = defaultOrigin Then
                            gMaestraInfo.XML = gMaestraBAL.GetXML(UUID)
                        Else
                            gMaestraInfo.XML = DIOT_BAL.getXMLAuditaNet(UUID)

                        End If

                        ' An empty or whitespace-only XML throws, and the Catch below shows that
                        ' text as an informational message rather than an error.
                        If String.IsNullOrEmpty(gMaestraInfo.XML) OrElse String.Compare(gMaestraInfo.XML.Trim(), String.Empty, True) = 0 Then Throw New Exception($"El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.")

                        frm.gMaestraInfo = gMaestraInfo

                        ' Opens modally; the Using block disposes the viewer only after the user
                        ' closes it.
                        CType(frm, Form).ShowDialog()
                    End Using
                Else
                    MessageBox.Show($"No se encontró la factura a visualizar", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show($"Debe seleccionar por lo menos un registro para poder visualizarlo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub IncludeBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles IncludeBarButtonItem.ItemClick
        ' All four include and exclude handlers, ribbon and simple buttons alike, route to IsValid
        ' with True or False on a new Thread. None of them wraps the call in Try/Catch.
        Callback.RunMethod(New Thread(Sub() IsValid(True)))
    End Sub

    Private Sub ExcludeBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExcludeBarButtonItem.ItemClick
        Callback.RunMethod(New Thread(Sub() IsValid(False)))
    End Sub

    Private Sub IncludeSimpleButton_Click(sender As Object, e As EventArgs) Handles IncludeSimpleButton.Click
        Callback.RunMethod(New Thread(Sub() IsValid(True)))
    End Sub

    Private Sub ExcludeSimpleButton_Click(sender As Object, e As EventArgs) Handles ExcludeSimpleButton.Click
        Callback.RunMethod(New Thread(Sub() IsValid(False)))
    End Sub

End Class
End Namespace
