' Shows a DataTable in a DevExpress grid and offers toolbar actions over it: close, print preview,
' toggling the find panel, and export to Excel or PDF. Callers load the data through SetDataSource
' before the form is used. Both export buttons ask for a path with a save dialog and hand it to
' one shared routine. That routine sets print options on the view, writes the file in the format
' its extension names, then tries to open the result or reports why it could not.
Imports LORVAVEX.MINETRA.WinForms.GeneralController
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors


Namespace Forms
Public Class GuardataParametersForm

    ''' <summary>
    ''' Whatever table is bound here is what preview, search and both exports work from.
    ''' </summary>
    Public Sub SetDataSource(dt As DataTable)
        ParamGridControl.DataSource = dt
    End Sub

    Private Sub AceptarXMLBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AceptarXMLBarButtonItem.ItemClick
        Me.Close()
    End Sub

    Private Sub VPreviaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VPreviaBarButtonItem.ItemClick
        Me.ParamGridControl.ShowPrintPreview()
    End Sub

    Private Sub BuscarBarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BuscarBarButtonItem1.ItemClick
        ' This acts as a toggle: a visible panel is pinned hidden, otherwise it is pinned visible.
        If ParametrosGridView.IsFindPanelVisible = True Then
            ParametrosGridView.OptionsFind.AlwaysVisible = False

            Exit Sub
        End If
        ParametrosGridView.OptionsFind.AlwaysVisible = True

    End Sub

    Private Sub ExportToExelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportToExelBarButtonItem.ItemClick
        Using saveFileDialog As New SaveFileDialog
            saveFileDialog.Filter = "Exel (2010) (.xlsx)|*.xlsx"

            ' Any dialog result other than Cancel is treated as a chosen path.
            If saveFileDialog.ShowDialog() <> DialogResult.Cancel Then
                ' Both export buttons pass True, so printed columns are fit to the page width.
                ExportToExceltoPdf(saveFileDialog.FileName, ParametrosGridView, ParamGridControl, True)
            End If
        End Using
    End Sub

    Private Sub ExportToPDFBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportToPDFBarButtonItem.ItemClick
        Using saveFileDialog As New SaveFileDialog
            saveFileDialog.Filter = "PDF (.pdf)|*.pdf"

            If saveFileDialog.ShowDialog() <> DialogResult.Cancel Then
                ExportToExceltoPdf(saveFileDialog.FileName, ParametrosGridView, ParamGridControl, True)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The extension picks the format. Only .xls, .xlsx and .pdf, in any letter case, write
    ''' anything, and any other extension leaves the file untouched.
    ''' </summary>
    Private Sub ExportToExceltoPdf(FileName As String, ByVal DataView As GridView, ByVal GridC As GridControl, ByVal AutoSize As Boolean)
        Dim type As String = New IO.FileInfo(FileName).Extension
        ' These print settings stay on the view after export, so later print previews use them
        ' too.
        DataView.OptionsPrint.PrintFooter = False
        DataView.OptionsPrint.UsePrintStyles = False
        DataView.OptionsPrint.AutoWidth = AutoSize
        DataView.OptionsPrint.ExpandAllDetails = True
        DataView.OptionsPrint.ExpandAllGroups = True
        DataView.OptionsBehavior.AutoPopulateColumns = True
        DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat
        DataView.BestFitColumns()
        ' Only the .xlsx branch uses these options; Text mode writes cells as their displayed text
        ' in one file.
        Dim options As DevExpress.XtraPrinting.XlsxExportOptions =
            New DevExpress.XtraPrinting.XlsxExportOptions(DevExpress.XtraPrinting.TextExportMode.[Text])
        options.ExportMode = DevExpress.XtraPrinting.XlsxExportMode.SingleFile
        Select Case type.ToLowerInvariant()
            Case ".xls"
                GridC.ExportToXls(FileName)
            Case ".xlsx"
                GridC.ExportToXlsx(FileName, options)
            Case ".pdf"
                GridC.ExportToPdf(FileName)
            Case Else
        End Select

        ' Whether the file exists after the write decides between opening it and showing the save
        ' error.
        If System.IO.File.Exists(FileName) Then
            Try
                ' Opens the file with whatever application is associated with its extension; any
                ' failure lands in the catch below.
                System.Diagnostics.Process.Start(FileName)
            Catch
                Dim msg As String = "El archivo no se pudo abrir."
                msg += Environment.NewLine + Environment.NewLine
                msg += "Path: " & FileName

                MessageBox.Show(msg, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            Dim msg As String = "El archivo no se pudo guardar."
            msg += Environment.NewLine + Environment.NewLine
            msg += "Path: " & FileName

            MessageBox.Show(msg, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ' This notice follows both branches, so it also appears after a save or open error.
        MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK)
    End Sub

End Class
End Namespace
