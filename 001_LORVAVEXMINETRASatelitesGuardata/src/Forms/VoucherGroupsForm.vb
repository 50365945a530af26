' Shows the voucher groups stored for a chosen month and year in a grouped grid, and acts on the
' rows the user checks in it. The Search button loads the grid and, on the first load that returns
' data, creates the check-mark selection helper that the XML, PDF, format, rename and remove
' actions read their rows from. Each action that changes data reloads the grid for the same month
' and year, so the period editors must still hold valid values. The PDF and format actions share
' the bEnableEvents flag so that a second click is ignored while one is still running.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core

Namespace Forms
''' <summary>
''' Partial form class: GridView1, the period editors, the ribbon items, TempGridCheckMarksSelection
''' and bEnableEvents are declared outside this file and shared by all handlers below.
''' </summary>
Public Class VoucherGroupsForm

    ''' <summary>
    ''' Only sets the default period: the grid stays empty until Search is clicked.
    ''' </summary>
    Private Sub VoucherGroupsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'Ventana Info
            Me.FormNameBarStaticItem.Caption = Me.Name
            AnioSpinEdit.EditValue = Now.Year
            ' SelectedIndex is zero-based, so in month 3 this selects index 2, the third item.
            MonthComboBoxEdit.SelectedIndex = Now.Month - 1
        Catch ex As Exception
            ' Any failure during setup is reported and the form still opens.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#Region "Métodos Ribbon 2018"
    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridControl1.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        ' Exports whatever the grid currently shows, including an empty grid.
        LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        ' Acts as a toggle: one ribbon button both opens and closes the find panel.
        If GridView1.IsFindPanelVisible Then
            GridView1.HideFindPanel()
        Else
            GridView1.ShowFindPanel()
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Loads the groups for the chosen period; the other actions rely on this having run, since it
    ''' creates the row selection helper.
    ''' </summary>
    Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
        Try
            'Validar Datos
            If String.IsNullOrEmpty(AnioSpinEdit.EditValue.ToString) Then
                AnioSpinEdit.Focus()
                ' Validation works by throwing, so the Catch below shows the message after focus
                ' has moved to the field to fix.
                Throw New Exception("Debe establecer un año")
            End If
            If String.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem) Then
                MonthComboBoxEdit.Focus()
                Throw New Exception("Debe estblecer un mes")
            End If

            Dim oBalBusiness As New Facturak.Business.CLS_GruposComprobantesBAL
            ' Both the grid and the delete, rename and remove reloads use this same call with the
            ' month text and year, so the period editors decide what is shown.
            Me.GridControl1.DataSource = oBalBusiness.GetGruposInfoDt(MonthComboBoxEdit.SelectedItem, CInt(AnioSpinEdit.EditValue))
            Me.GridView1.ExpandAllGroups()
            If Me.GridControl1.DataSource Is Nothing Then
                MessageBox.Show("No hay Grupos almacenados en este periodo.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' The selection helper is attached to GridView1 only once, on the first search
                ' that returns data; later searches reuse it. Until then the actions that test it
                ' for Nothing show their "select" message instead of running.
                If TempGridCheckMarksSelection Is Nothing Then
                    TempGridCheckMarksSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(GridView1)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub DeleteRepositoryItemButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles DeleteRepositoryItemButtonEdit.ButtonClick
        If Not GridView1.GetFocusedRow Is Nothing Then
            ' Rows whose Id value is zero or negative get no prompt and nothing is deleted.
            If GridView1.GetFocusedRowCellValue(Me.IdGridColumn) > 0 Then
                If MessageBox.Show("¿Confirma que desea eliminar el registro seleccionado?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                    Dim oBal As New CLS_GruposComprobantesBAL
                    ' Deletes by the group row's Id alone, unlike the two-argument Delete in the
                    ' remove action, which takes a voucher id and a group id.
                    oBal.Delete(GridView1.GetFocusedRowCellValue(Me.IdGridColumn))
                    'Refrescar
                    Me.GridControl1.DataSource = oBal.GetGruposInfoDt(MonthComboBoxEdit.SelectedItem, CInt(AnioSpinEdit.EditValue))
                    ' Groups are expanded again after rebinding so the reloaded rows stay visible.
                    Me.GridView1.ExpandAllGroups()
                End If
            End If
        End If
    End Sub

    Private Sub VerxmlBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerxmlBarButtonItem.ItemClick
        ' The XML view needs exactly one checked row; zero or several checked rows lead to the
        ' message in the Else branch.
        If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount = 1 Then
            Dim SelectedRowView As System.Data.DataRowView = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)
            Dim oBal As New CLS_gMaestraBAL
            Dim iID As Integer = SelectedRowView.Item("gMaestraId")
            ' Using disposes the viewer once its modal dialog closes.
            Using xf As New XmlViewForm
                xf.gMaestraInfo = oBal.GetEntityObjects(iID)
                xf.ShowDialog()
            End Using
        Else
            MessageBox.Show("Debe seleccionar un Comprobante para poder ver su XML.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


    Private Sub VerPDFBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerPDFBarButtonItem.ItemClick
        ' Guard against re-entry: while the viewer is open the flag is False, so further clicks do
        ' nothing until the Finally restores it.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount = 1 Then
                    Dim SelectedRowView As System.Data.DataRowView = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)
                    Dim oBal As New CLS_gMaestraBAL
                    Dim iID As Integer = SelectedRowView.Item("gMaestraId")
                    Dim _gMaestraInfo As CLS_gMaestraInfo = oBal.GetEntityObjects(iID)

                    ' A zero IdPDF means no attachment, and the Throw below is turned into an
                    ' information message by the Catch.
                    If _gMaestraInfo.IdPDF > 0 Then
                        Dim _FilleAttachInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                        Dim _FileAttach_bal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                        _FilleAttachInfo = _FileAttach_bal.GetFileAttach(_gMaestraInfo.IdPDF, True)
                        ' If the attachment cannot be loaded, or comes back with Id 0, the handler
                        ' ends without any message.
                        If Not _FilleAttachInfo Is Nothing AndAlso _FilleAttachInfo.Id > 0 Then
                            'Verificar que exista el directorio
                            If Not System.IO.Directory.Exists(Core.BusinessLayer.MOD_General.gSystemConfig.TempDirectory) Then
                                System.IO.Directory.CreateDirectory(Core.BusinessLayer.MOD_General.gSystemConfig.TempDirectory)
                            End If
                            Dim sFileName As String = String.Empty

                            ' The temporary file keeps the attachment's stored file name, so two
                            ' vouchers whose attachments share a name use the same path.
                            sFileName = IO.Path.Combine(Core.BusinessLayer.MOD_General.gSystemConfig.TempDirectory, _FilleAttachInfo.FileName)
                            PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(sFileName, _FilleAttachInfo.FileData)
                            'Reporte 
                            Dim _Process As New System.Diagnostics.Process
                            _Process.StartInfo.FileName = sFileName
                            ' WaitForExit blocks the form until the program opened for the PDF
                            ' exits, so the temporary file is deleted only after viewing. When an
                            ' already running viewer opens the file, no process starts and the
                            ' file is left for that viewer.
                            If _Process.Start() Then
                                _Process.WaitForExit()
                                'Borramos el archivo PDF
                                Try
                                    ' A failed delete, for example while the file is still open
                                    ' elsewhere, is ignored so it cannot raise an error after the
                                    ' document was shown.
                                    System.IO.File.Delete(sFileName)
                                Catch ex As Exception

                                End Try
                            End If

                        End If

                    Else
                        Throw New Exception("No tiene un pdf adjunto")
                    End If
                Else
                    MessageBox.Show("Debe seleccionar un Comprobante para poder ver su PDF.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' Runs on success and on error alike, so the flag and cursor are never left in
                ' their busy state.
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub VerFormatoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VerFormatoBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Unlike the XML and PDF actions, any number of checked rows is accepted here; the
                ' first one decides the template and the report, and all of them become report
                ' parameters.
                If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim oBal As New CLS_gMaestraBAL
                    'Obtener Guardata Info
                    Dim SelectedRowView As System.Data.DataRowView = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)
                    Dim iID As Integer = SelectedRowView.Item("gMaestraId")
                    Dim _gMaestraInfo As CLS_gMaestraInfo = oBal.GetEntityObjects(iID)
                    'Verificar si cuenta con un reporte seleccionado
                    Dim oFileAttachBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    ' Looks for a report template attached under the "GuardataRPT" key for the
                    ' first voucher's AgrupacionId; when none is found the report runs without
                    ' one.
                    Dim oFileAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = oFileAttachBal.GetFileAttach("GuardataRPT", _gMaestraInfo.AgrupacionId, False)
                    Dim oReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    ' String.Compare returns 0 only for an exact match, so vouchers whose Origen
                    ' is "Recibos de Nómina" use the GetRecibos report and every other origin uses
                    ' GetComprobantes.
                    Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = If(String.Compare(_gMaestraInfo.Origen, "Recibos de Nómina") = 0, oReportBAL.GetReport("GetRecibos"), oReportBAL.GetReport("GetComprobantes"))
                    ' Generar el p_value
                    Dim p_value As New ArrayList
                    Dim sDocs As String = String.Empty

                    ' Each checked row's entity is loaded again to read its ID, and the IDs are
                    ' joined with commas: checked vouchers with IDs 5, 9 and 12 give "5,9,12".
                    For i = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                        Dim SelectedRowView2 As System.Data.DataRowView = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)
                        Dim iID2 As Integer = SelectedRowView2.Item("gMaestraId")
                        Dim _gMaestraInfo2 As CLS_gMaestraInfo = oBal.GetEntityObjects(iID2)
                        If String.IsNullOrEmpty(sDocs) Then
                            sDocs = _gMaestraInfo2.ID.ToString
                        Else
                            sDocs = String.Format("{0},{1}", sDocs, _gMaestraInfo2.ID.ToString)
                        End If
                    Next
                    ' The whole list goes in as a single parameter value, not one value per
                    ' voucher.
                    p_value.Add(sDocs)
                    Dim oCust_BussReport As New LORVAVEX.MINETRA.WinForms.eBook.CLS_Report
                    ' An Id above zero means a template was found, so it is passed as the fourth
                    ' argument of PerformReport.
                    If Not oFileAttachInfo Is Nothing AndAlso oFileAttachInfo.Id > 0 Then
                        ' Abrir el filtro de reportes
                        oCust_BussReport.PerformReport(oReportInfo.Id, p_value, 0, oFileAttachInfo.Id)
                    Else
                        oCust_BussReport.PerformReport(oReportInfo.Id, p_value, 0)
                    End If
                Else
                    MessageBox.Show("Debe seleccionar un Comprobante para poder ver su Formato.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' This handler also shows the stack trace, unlike the other handlers.
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub EditarNombreGrupoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditarNombreGrupoBarButtonItem.ItemClick
        Try
            'Obtener Id de Grupo Seleccionado
            If Not TempGridCheckMarksSelection Is Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                'Obtenemos al primero
                Dim SelectedRowView As System.Data.DataRowView = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)
                ' Only the first checked row's group is edited; other checked rows are ignored.
                Dim iIdGrupo As Integer = SelectedRowView.Item("idGrupo")
                'Obtenemos el id del libro "Grupos de Comprobantes"
                Dim oLibroBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
                ' The group name is edited as a document of the book looked up by the
                ' "gGruposNombre" key, with the group id as its document number.
                Dim oLibroInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = oLibroBal.GetBook("gGruposNombre")
                Using xf As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                    With xf
                        .BookId = oLibroInfo.Id
                        .DocumentNumber = iIdGrupo
                        ' The editor is limited to this one document and its delete button is
                        ' turned off, so only the name can be changed there.
                        .OnlyOneDocument = True
                        .DeleteDocumentBarButtonItem.Enabled = False
                        .ShowDialog(Me)
                    End With
                End Using

                Dim oBal As New CLS_GruposComprobantesBAL
                ' The grid is reloaded after the dialog closes, whether or not the name was saved,
                ' so a new name shows at once.
                GridControl1.DataSource = oBal.GetGruposInfoDt(MonthComboBoxEdit.SelectedItem, CInt(AnioSpinEdit.EditValue))
                Me.GridView1.ExpandAllGroups()
            Else
                MessageBox.Show("Debe seleccionar un Grupo para poder editar su nombre.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
        Catch ex As Exception
            MessageBox.Show("EditarNombreGrupoBarButtonItem_ItemClick: " & ex.Message, "", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub QuitarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles QuitarBarButtonItem.ItemClick
        Try
            ' Unlike the other actions, this one reads the selection helper without testing it for
            ' Nothing; before the first search that returns data, the error ends up in the Catch
            ' below.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("Ninguna factura seleccionada", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim _balGrupo As New Facturak.Business.CLS_GruposComprobantesBAL

            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                ' Both values pass through ToString and then an implicit conversion to Integer; a
                ' non-numeric value throws and stops the loop, and removals already done in
                ' earlier passes are kept.
                Dim guardataId As Integer = TempGridCheckMarksSelection.GetSelectedRow(i)("gMaestraID").ToString
                Dim GrupoId As Integer = TempGridCheckMarksSelection.GetSelectedRow(i)("idGrupo").ToString

                ' Each checked voucher is removed from its own group with one call per row; the
                ' row's Id value is not used here.
                _balGrupo.Delete(guardataId, GrupoId)

            Next
            MessageBox.Show("Los comprobantes seleccionados han sido excluidos del grupo correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            MessageBox.Show("Error en QuitarBarButtonItem_ItemClick: " & ex.Message)
        Finally
            ' Finally also runs after the early Exit Sub and after an error, so the grid is always
            ' reloaded for the current period.
            SearchSimpleButton.PerformClick()
        End Try
    End Sub
End Class
End Namespace
