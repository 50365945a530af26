' Event handlers for an import form that look up stored invoice records for a chosen year and
' month and then act on the rows ticked in the check-mark selection. The search handler validates
' the period and loads the record list into m_gMaestraList. Depending on the general
' configuration, it can also load the tax tables. It then passes the monthly summary to the
' grouping pivot control. The other handlers read TempGridCheckMarksSelection to view a record's
' XML, cancellation acknowledgement or PDF, print it, reassign its group, move it to another year
' or open group reports. Every handler that does data work sets bEnableEvents to False while it
' runs and restores it in Finally, so clicks that arrive in the meantime are ignored.
Imports LORVAVEX.MINETRA.WinForms.Common

Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA

Imports DevExpress.XtraLayout

Namespace Forms
    Partial Public Class GuardataImportForm
        Inherits WinForms.eBookGeneralRibbonForm

#Region "Class Level Variables"

#End Region

#Region "Private Variables"

#End Region

#Region "Search And Select"
        ''' <summary>
        ''' Runs the search for the selected period. Any validation failure is thrown, caught below
        ''' and shown in a message box. Finally still closes the wait form and re-enables events,
        ''' including after the early Return.
        ''' </summary>
        Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
            If bEnableEvents = True Then
                bEnableEvents = False

                Try
                    ' The general configuration is read first because it decides both which
                    ' Zalbeno buttons are shown and whether the tax tables and ISH columns are
                    ' loaded.
                    Dim oGeneralConfigInfo As New CLS_GeneralConfigInfo
                    Dim oGeneralConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
                    oGeneralConfigInfo = oGeneralConfigBAL.GetGeneralConfig
                    ' The wait form is opened only if it is not already showing. DoEvents lets it
                    ' and the wait cursor paint before the blocking data calls start.
                    If SplashScreenManager1.IsSplashFormVisible = False Then SplashScreenManager1.ShowWaitForm()
                    Me.Cursor = Cursors.WaitCursor
                    Windows.Forms.Application.DoEvents()
                    ' The year must be 2011 or later. For example, an EditValue of 2010 throws,
                    ' and the user sees the message instead of an empty search.
                    If AnioSpinEdit.EditValue < 2011 Then
                        Throw New Exception("Debe establecer un año superior al 2010")
                    End If

                    ' If no month is selected, SelectedItem is Nothing and the cast gives Nothing,
                    ' which counts as empty and stops the search.
                    If String.IsNullOrEmpty(CType(MonthComboBoxEdit.SelectedItem, String)) Then
                        Throw New Exception("Debe establecer un mes")
                    End If

                    ' The second grid is cleared before anything loads, so rows from a previous
                    ' period are not left on screen while the new one is read.
                    ImportGrid2Control1.DataSource = Nothing
                    ImportGrid2Control1.RefreshDataSource()
                    ' When ImportarZalbeno is on, only the Trabajadores button is shown. The
                    ' Exportar button keeps its current visibility.
                    If oGeneralConfigInfo.ImportarZalbeno = True Then
                        TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Always

                    Else
                        ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never
                        TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never
                    End If
                    SplashScreenManager1.SetWaitFormDescription("Obteniendo los comprobantes del año y mes seleccionados...")
                    Dim oCLS_gMaestraBAL As New BusinessLayer.CLS_gMaestraBAL

                    ' The record list is fetched using the month as its selected text and the
                    ' year, filtered by the origin shown in OrigenLabelControl. The summary calls
                    ' below instead pass the month as a number, SelectedIndex + 1, so the third
                    ' month in the list becomes 3.
                    m_gMaestraList = oCLS_gMaestraBAL.GetEntityObjectsbyMesAño(MonthComboBoxEdit.SelectedItem, AnioSpinEdit.EditValue, False, OrigenLabelControl.Text)
                    ' The tax queries go through the form-level m_gMaestraBAL, not the local
                    ' oCLS_gMaestraBAL. If both the detailed and the summed flags are on, the
                    ' summed queries run second and overwrite dtImpuestos and dtFacturasImpuestos.
                    ' If neither flag is on, the two tables keep whatever they held before.
                    If oGeneralConfigInfo.MostrarImpuestos = True Then
                        If oGeneralConfigInfo.MostrarImpuestosDet = True Then
                            dtImpuestos = m_gMaestraBAL.GetImpuestosbyMesAño3_3(MonthComboBoxEdit.SelectedItem.ToString, Convert.ToInt32(AnioSpinEdit.EditValue), OrigenLabelControl.Text)
                            dtFacturasImpuestos = m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño3_3(MonthComboBoxEdit.SelectedItem.ToString, Convert.ToInt32(AnioSpinEdit.EditValue), OrigenLabelControl.Text)
                        End If
                        If oGeneralConfigInfo.MostrarImpuestosSum = True Then
                            dtImpuestos = m_gMaestraBAL.GetImpuestosbyMesAñoSum3_3(MonthComboBoxEdit.SelectedItem.ToString, Convert.ToInt32(AnioSpinEdit.EditValue), OrigenLabelControl.Text)
                            dtFacturasImpuestos = m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum3_3(MonthComboBoxEdit.SelectedItem.ToString, Convert.ToInt32(AnioSpinEdit.EditValue), OrigenLabelControl.Text)
                        End If
                        ' The two ISH columns of the main grid are shown only when taxes are
                        ' shown, and hidden otherwise.
                        ImportGrid1View.Columns("ISHPorcentaje").Visible = True
                        ImportGrid1View.Columns("ISHImporte").Visible = True

                    Else
                        ImportGrid1View.Columns("ISHPorcentaje").Visible = False
                        ImportGrid1View.Columns("ISHImporte").Visible = False
                    End If

                    ' When lPrimera is not True and no records came back, the monthly summary is
                    ' still loaded before the "no XMLs" message and the early Return. When
                    ' lPrimera is True, a Nothing list continues to the summary load below.
                    If lPrimera <> True Then
                        If m_gMaestraList Is Nothing Then
                            CtrL_GeneralAgrupaciones1.LoadPivotGridData(oCLS_gMaestraBAL.GetResumenMensual(AnioSpinEdit.EditValue, MonthComboBoxEdit.SelectedIndex + 1, m_IsCancelledVisible, OrigenLabelControl.Text))
                            MessageBox.Show("No hay XMLs almacenados en este periodo.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End If
                    End If
                    ' Cancelled records are removed from m_gMaestraList unless the cancelled view
                    ' is on. The filter is skipped for a Nothing or empty list, and FindAll
                    ' returns a new list rather than editing the old one.
                    If m_IsCancelledVisible = False Then
                        If m_gMaestraList IsNot Nothing Then
                            If m_gMaestraList.Count > 0 Then
                                m_gMaestraList = m_gMaestraList.FindAll(Function(x) (x.Cancelado = False))
                            End If
                        End If
                    End If

                    SplashScreenManager1.SetWaitFormDescription("Cargando el resumen mensual...")


                    ' The pivot control is given the same year, month and cancelled flag that the
                    ' summary query uses. The summary therefore matches the filters just applied
                    ' to the record list.
                    CtrL_GeneralAgrupaciones1.m_anio = AnioSpinEdit.EditValue
                    CtrL_GeneralAgrupaciones1.m_Mes = MonthComboBoxEdit.SelectedItem
                    CtrL_GeneralAgrupaciones1.IsCancelledVisible = m_IsCancelledVisible
                    CtrL_GeneralAgrupaciones1.LoadPivotGridData(oCLS_gMaestraBAL.GetResumenMensual(AnioSpinEdit.EditValue, MonthComboBoxEdit.SelectedIndex + 1, m_IsCancelledVisible, OrigenLabelControl.Text))
                    CtrL_GeneralAgrupaciones1.FocusedCellChanged()

                Catch ex As System.Exception
                    ' Errors are reported with their stack trace in an information box, and the
                    ' form stays usable because Finally resets its state.
                    MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    ' These cleanup steps run on every exit path, including the early Return when
                    ' the period has no records.
                    If SplashScreenManager1.IsSplashFormVisible = True Then SplashScreenManager1.CloseWaitForm()
                    bEnableEvents = True
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Expands every group in the main grid view.
        ''' </summary>
        Private Sub ExpandBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExpandBarButtonItem.ItemClick
            ImportGrid1View.ExpandAllGroups()
        End Sub

        ''' <summary>
        ''' Collapses every group in the main grid view.
        ''' </summary>
        Private Sub ColapsBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ColapsBarButtonItem.ItemClick
            ImportGrid1View.CollapseAllGroups()
        End Sub

        ''' <summary>
        ''' Shows the XML of exactly one ticked record. No tick gives one message. Several ticks,
        ''' select-all or a Nothing selection object all fall to the final message.
        ''' </summary>
        Private Sub VerXMLBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles VerXMLBarButtonItem.ItemClick
            If bEnableEvents = True Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    ' A new business object is stored in the m_gMaestraBAL field, which is the
                    ' same field the search uses for its tax queries.
                    m_gMaestraBAL = New BusinessLayer.CLS_gMaestraBAL
                    If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount = 0 Then
                        MessageBox.Show("Debe seleccionar un Xml para poder visualizarlo.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    ElseIf TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount = 1 AndAlso TempGridCheckMarksSelection.IsSelectedAll = False Then
                        Using oXmlViewForm = New XmlViewForm
                            Dim oCLS_gMaestraInfo As CLS_gMaestraInfo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), CLS_gMaestraInfo)
                            ' The XML text is not kept in the grid rows. It is fetched by record
                            ' ID when needed and written onto the selected row object before the
                            ' viewer receives it.
                            oCLS_gMaestraInfo.XML = m_gMaestraBAL.GetXML(oCLS_gMaestraInfo.ID)
                            oXmlViewForm.gMaestraInfo = oCLS_gMaestraInfo
                            oXmlViewForm.ShowDialog()
                        End Using
                    Else
                        MessageBox.Show("Solo debe seleccionar un Xml para poder visualizarlo.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Shows the cancellation acknowledgement for one ticked record. The selection rules are
        ''' the same as for the XML viewer, and the record must also be marked Cancelado.
        ''' </summary>
        Private Sub VerAcuseCanceladoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles VerAcuseCanceladoBarButtonItem.ItemClick
            If bEnableEvents = True Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    m_gMaestraBAL = New BusinessLayer.CLS_gMaestraBAL
                    If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount = 0 Then
                        MessageBox.Show("Debe seleccionar un Comprobante para poder visualizarlo.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    ElseIf TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount = 1 AndAlso TempGridCheckMarksSelection.IsSelectedAll = False Then
                        Dim oCLS_gMaestraInfo As CLS_gMaestraInfo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), CLS_gMaestraInfo)
                        If oCLS_gMaestraInfo.Cancelado = True Then
                            ' A DBNull acknowledgement and an empty one are both treated as
                            ' missing, and both lead to the "no acknowledgement" message.
                            If (If(IsDBNull(oCLS_gMaestraInfo.AcuseCancelado), "", oCLS_gMaestraInfo.AcuseCancelado)) <> "" Then
                                Using oCancelledAckViewForm As New CancelledAckViewForm
                                    oCancelledAckViewForm.gMaestraInfo = oCLS_gMaestraInfo
                                    oCancelledAckViewForm.ShowDialog()
                                End Using
                            Else
                                MessageBox.Show("El comprobante no tiene Acuse de Cancelación.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            MessageBox.Show("Debe seleccionar un Comprobante cancelado para poder visualizar el Acuse de Cancelación.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return
                        End If
                    Else
                        MessageBox.Show("Solo debe seleccionar un Xml para poder visualizarlo.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try

            End If
        End Sub

        ''' <summary>
        ''' Opens or attaches the PDF of one ticked record. Any other selection, including a Nothing
        ''' selection object, does nothing and shows no message. With a count of 1, the index
        ''' SelectedCount - 1 is 0, the only ticked row.
        ''' </summary>
        Private Sub VerPdfBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles VerPdfBarButtonItem.ItemClick
            If bEnableEvents = True Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    If TempGridCheckMarksSelection IsNot Nothing Then
                        If TempGridCheckMarksSelection.SelectedCount = 1 AndAlso TempGridCheckMarksSelection.IsSelectedAll = False Then
                            Dim oCLS_gMaestraInfo As CLS_gMaestraInfo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(TempGridCheckMarksSelection.SelectedCount - 1), CLS_gMaestraInfo)
                            ' An IdPDF above zero means an attachment exists. Zero or less leads
                            ' to the offer to attach one.
                            If oCLS_gMaestraInfo.IdPDF > 0 Then
                                Dim oCLS_FileAttachInfo As New CLS_FileAttachInfo
                                Dim oCLS_FileAttach As New CLS_FileAttach
                                ' If no attachment is found or its Id is not positive, the click
                                ' ends silently.
                                oCLS_FileAttachInfo = oCLS_FileAttach.GetFileAttach(oCLS_gMaestraInfo.IdPDF, True)
                                If oCLS_FileAttachInfo IsNot Nothing Then
                                    If oCLS_FileAttachInfo.Id > 0 Then
                                        ' The temp directory is created on demand so the write
                                        ' below has a folder to land in.
                                        If Not IO.Directory.Exists(BusinessLayer.gSystemConfig.TempDirectory) Then
                                            IO.Directory.CreateDirectory(BusinessLayer.gSystemConfig.TempDirectory)
                                        End If
                                        Dim sFileName As String = String.Empty
                                        ' The temp copy uses the file name stored with the
                                        ' attachment, so two attachments with the same name write
                                        ' to the same path.
                                        sFileName = IO.Path.Combine(BusinessLayer.gSystemConfig.TempDirectory, oCLS_FileAttachInfo.FileName)
                                        PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(sFileName, oCLS_FileAttachInfo.FileData)
                                        ' The file path is started as a process. WaitForExit
                                        ' blocks this form until that process ends, and only then
                                        ' is the temp copy deleted. Delete errors are swallowed.
                                        ' If Start returns False, the file stays in the temp
                                        ' directory.
                                        Using pro As New Process
                                            pro.StartInfo.FileName = sFileName
                                            If pro.Start() Then
                                                pro.WaitForExit()
                                                Try
                                                    IO.File.Delete(sFileName)
                                                Catch ex As Exception

                                                End Try
                                            End If
                                        End Using
                                    End If
                                End If
                            Else
                                ' The user chooses a PDF to attach. Its bytes are saved with
                                ' ProgramSec "GuardataPDF" and IdSec set to the record ID. Its
                                ' name is Serie followed by Folio, so Serie "A" and Folio "123"
                                ' give "A123.pdf".
                                If MessageBox.Show("Este documento no tiene un PDF adjunto, desa agregar uno?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                                    Dim openFileDialog1 As New OpenFileDialog

                                    openFileDialog1.InitialDirectory = "c:\"
                                    openFileDialog1.Filter = "Pdf files (*.pdf)|*.pdf"
                                    openFileDialog1.RestoreDirectory = True

                                    If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                        Dim oCLS_FileAttach As New CLS_FileAttach With {
                                            .ConnectionString = Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                                        }
                                        Dim oCLS_FileAttachInfo As New CLS_FileAttachInfo With {
                                            .AttachDate = Now.Date,
                                            .IdSec = oCLS_gMaestraInfo.ID,
                                            .ProgramSec = "GuardataPDF",
                                            .FileName = String.Concat(oCLS_gMaestraInfo.Serie, oCLS_gMaestraInfo.Folio, ".pdf"),
                                            .FileData = IO.File.ReadAllBytes(openFileDialog1.FileName),
                                            .ContentType = "PDF"
                                        }
                                        ' Save returns the new attachment ID. It is written to the
                                        ' record's IdPDF and the record is saved, so the next
                                        ' click opens the PDF instead of offering to attach one.
                                        Dim newIdFileAttach As Integer = oCLS_FileAttach.Save(oCLS_FileAttachInfo)
                                        oCLS_gMaestraInfo.IdPDF = newIdFileAttach
                                        Dim oCLS_gMaestraBAL As New BusinessLayer.CLS_gMaestraBAL
                                        oCLS_gMaestraBAL.Save(oCLS_gMaestraInfo, Nothing, Nothing)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Unlike the other handlers, this one shows only the error message, without
                    ' the stack trace.
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Prints the ticked records. The first ticked row alone decides the report, the attached
        ''' template and the QR code. The IDs of every ticked row go into the single filter.
        ''' </summary>
        Private Sub VerPrintFormatBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles VerPrintFormatBarButtonItem.ItemClick
            If bEnableEvents = True Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    If TempGridCheckMarksSelection IsNot Nothing Then
                        If TempGridCheckMarksSelection.SelectedCount > 0 Then
                            Dim oCLS_gMaestraInfo As CLS_gMaestraInfo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), CLS_gMaestraInfo)

                            Dim oCLS_FileAttach As New CLS_FileAttach
                            ' The print template is looked up as a "GuardataRPT" attachment for
                            ' the first record's group, with the False flag instead of the True
                            ' used when fetching a PDF.
                            Dim oCLS_FileAttachInfo As CLS_FileAttachInfo = oCLS_FileAttach.GetFileAttach("GuardataRPT", oCLS_gMaestraInfo.AgrupacionId, False)

                            Dim oCLS_ReportInfo As CLS_ReportInfo
                            Dim oCLS_ReportBAL As New CLS_ReportBAL

                            ' Records whose Origen is exactly "Recibos de Nómina" print with the
                            ' "GetRecibos" report. Every other origin uses "GetComprobantes".
                            If String.Compare(oCLS_gMaestraInfo.Origen, "Recibos de Nómina") = 0 Then
                                oCLS_ReportInfo = oCLS_ReportBAL.GetReport("GetRecibos")
                            Else
                                oCLS_ReportInfo = oCLS_ReportBAL.GetReport("GetComprobantes")
                            End If

                            Dim oFilters = New ArrayList
                            Dim CLS_gMaestraIds As String = String.Empty


                            ' The IDs are joined with commas and no spaces. For example, records
                            ' 5, 8 and 13 give the filter "5,8,13".
                            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                Dim oCLS_gMaestraInfo0 As CLS_gMaestraInfo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), CLS_gMaestraInfo)
                                If String.IsNullOrEmpty(CLS_gMaestraIds) Then
                                    CLS_gMaestraIds = oCLS_gMaestraInfo0.ID.ToString
                                Else
                                    CLS_gMaestraIds = String.Format("{0},{1}", CLS_gMaestraIds, oCLS_gMaestraInfo0.ID.ToString)
                                End If
                            Next

                            oFilters.Add(CLS_gMaestraIds)

                            ' A QR code is inserted before the report runs and deleted right after
                            ' it. It is built only for the first selected record, even when
                            ' several are printed. The delete also runs if the report throws.
                            Dim bal = New CLS_QRCodeBAL()
                            Dim oCLS_gComprobanteBALs = New BusinessLayer.CLS_gComprobanteBAL()
                            Dim oCLS_gComprobanteInfos As CLS_gComprobanteInfo = oCLS_gComprobanteBALs.GetEntityObject(oCLS_gMaestraInfo.ID)
                            ' The QR code is inserted only when the first record has a comprobante
                            ' entity. The delete in Finally runs in every case, including when
                            ' nothing was inserted.
                            If Not IsNothing(oCLS_gComprobanteInfos) Then
                                bal.BuildAndInsertQRCode(98, oCLS_gMaestraInfo.ID, oCLS_gMaestraInfo.Total, oCLS_gMaestraInfo.TipoDeCambio, oCLS_gMaestraInfo.VersionCFDI, oCLS_gComprobanteInfos.SelloCFD, oCLS_gMaestraInfo.RFCReceptor, oCLS_gMaestraInfo.uuid, 2)
                            End If

                            Try
                                Dim oCLS_report As New WinForms.eBook.CLS_Report
                                ' A template attachment with a positive Id is passed to the report
                                ' as an extra argument. Otherwise the report runs with its default
                                ' layout.
                                If oCLS_FileAttachInfo IsNot Nothing Then
                                    If oCLS_FileAttachInfo.Id > 0 Then
                                        oCLS_report.PerformReport(oCLS_ReportInfo.Id, oFilters, 0, oCLS_FileAttachInfo.Id)
                                    Else
                                        oCLS_report.PerformReport(oCLS_ReportInfo.Id, oFilters, 0)
                                    End If
                                Else
                                    oCLS_report.PerformReport(oCLS_ReportInfo.Id, oFilters, 0)
                                End If
                            Finally
                                bal.DeleteQRCode(98, oCLS_gMaestraInfo.ID)
                            End Try
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Sends every ticked row to the group assignment dialog. The selection is cleared after
        ''' the dialog closes, whatever the user did in it.
        ''' </summary>
        Private Sub AgrupacionBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AgrupacionBarButtonItem.ItemClick
            If bEnableEvents = True Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    ' A Nothing selection object and an empty selection both lead to the "select
                    ' an XML" message.
                    If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim gMaestraInfoList As New List(Of CLS_gMaestraInfo)
                        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                            gMaestraInfoList.Add(TempGridCheckMarksSelection.GetSelectedRow(i))
                        Next
                        If gMaestraInfoList.Count > 0 Then
                            Using frm = New AgrupacionAssignForm
                                frm.gMaestraInfoList = gMaestraInfoList
                                frm.ShowDialog()
                            End Using
                            TempGridCheckMarksSelection.ClearSelection()
                        End If
                    Else
                        MessageBox.Show("Debe seleccionar un Xml para hacer el cambio.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Draws Counter and Total cells red and bold when the value is above zero. For example, a
        ''' Total of 0 keeps the default style, and cells in other columns are never changed.
        ''' </summary>
        Private Sub TreeList1_NodeCellStyle(sender As Object, e As CustomDrawNodeCellEventArgs)
            Select Case e.Column.FieldName
                Case "Counter", "Total"
                    If e.CellValue > 0 Then
                        e.Appearance.ForeColor = Color.Red
                        e.Appearance.Font = New Font(e.Appearance.Font, FontStyle.Bold)
                    End If
            End Select

        End Sub

        ''' <summary>
        ''' Moves the ticked records to another fiscal year through YearChangeForm after the user
        ''' confirms. Answering No leaves the records and the selection unchanged.
        ''' </summary>
        Private Sub CambiarañoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CambiarañoBarButtonItem.ItemClick
            If bEnableEvents = True Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                        If MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                            Dim gMaestraInfoList As New List(Of CLS_gMaestraInfo)
                            For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                                gMaestraInfoList.Add(TempGridCheckMarksSelection.GetSelectedRow(i))
                            Next
                            If gMaestraInfoList.Count > 0 Then
                                Using frm = New YearChangeForm
                                    frm.gMaestraList = gMaestraInfoList
                                    frm.ShowDialog()
                                End Using
                                ' The selection is cleared once the dialog closes, whether or not
                                ' the year change was applied.
                                TempGridCheckMarksSelection.ClearSelection()
                            End If
                        End If
                    Else
                        MessageBox.Show("Debe seleccionar un Xml para hacer el cambio.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Opens the group report dialog only when the pivot control has exactly one group ID. Zero
        ''' or several groups do nothing and show no message.
        ''' </summary>
        Private Sub ReportsBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ReportsBarButtonItem.ItemClick
            If bEnableEvents = True Then
                bEnableEvents = False
                Try
                    Cursor = Cursors.WaitCursor
                    Dim oAgrupacionesBAL As New CLS_AgrupacionesBAL
                    If CtrL_GeneralAgrupaciones1.AgrupacionIdList IsNot Nothing AndAlso CtrL_GeneralAgrupaciones1.AgrupacionIdList.Count = 1 Then
                        ' The single group is loaded so the dialog can be given its Id and Nombre.
                        Dim oAgrupacion As CLS_AgrupacionesInfo = oAgrupacionesBAL.GetEntityObjects(CtrL_GeneralAgrupaciones1.AgrupacionIdList(0))

                        Dim frm As New ReportGroupConfigForm
                        frm.AgrupacionId = oAgrupacion.Id
                        frm.GroupName = oAgrupacion.Nombre
                        frm.ShowConfigurationButtons = False
                        frm.Anio = AnioSpinEdit.EditValue
                        ' The month goes to the dialog as a number, SelectedIndex + 1, the same
                        ' form the summary queries use.
                        frm.Mes = MonthComboBoxEdit.SelectedIndex + 1

                        ' The form is built outside the Using block but disposed by it after the
                        ' dialog closes. The ticked rows are then cleared and LoadActualDate runs.
                        Using frm
                            frm.ShowDialog(Me)
                            TempGridCheckMarksSelection.ClearSelection()
                            LoadActualDate()
                        End Using
                    End If


                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    ' Cleanup clears the program message, resets the cursor and re-enables events
                    ' after the dialog or after an error.
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End Sub

#End Region

    End Class
End Namespace
