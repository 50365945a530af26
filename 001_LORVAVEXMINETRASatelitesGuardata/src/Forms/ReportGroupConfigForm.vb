' Manages the report buttons attached to one report grouping, identified by AgrupacionId. The form
' lists them in a grid and lets the user add, edit, delete or run the focused one, with a lookup
' that turns report ids into names. Each handler first checks and clears bEnableEvents, so a
' second click is ignored while one is running. It shows a wait cursor and restores the cursor,
' the flag and the status message in Finally. The caller must set AgrupacionId, and also Anio, Mes
' and GroupName, before the form loads. Every save or delete goes through CLS_Button and is
' followed by LoadData, so the grid is always re-read from storage rather than patched in place.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports DevExpress.XtraBars

Namespace Forms
''' <summary>
''' The public properties at the end are the form's inputs. ShowConfigurationButtons switches two
''' ribbon page groups on or off together.
''' </summary>
Public Class ReportGroupConfigForm
#Region "Eventos"
    Private Sub ReportGroupConfigForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart makes the loading run only on the first Load. bEnableEvents is cleared while
        ' loading so handlers triggered meanwhile do nothing.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    Me.Cursor = Cursors.WaitCursor
                    FormNameBarStaticItem.Caption = Me.Name
                    SetProgramMessage("Cargando los reportes de la agrupación...")
                    ' LoadReportTable runs after the grid is bound. Its table also becomes the
                    ' report list that the add and edit dialogs receive through dtReports.
                    LoadData()
                    ReportesGridView.ViewCaption = String.Format("Reportes de la agrupación: {0}", GroupName)
                    LoadReportTable()
                Catch ex As Exception
                    ' A failure here is only shown to the user, and the form stays open with
                    ' whatever loaded before the error.
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                    SetProgramMessage("")
                End Try
            End If
        End If
    End Sub
    Private Sub ExecuteReportBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExecuteReportBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = Cursors.WaitCursor
                ' Running needs a positive group id and a focused row. With no focused row,
                ' GetFocusedRow gives Nothing and the click does nothing.
                If AgrupacionId > 0 Then
                    Dim oButtonInfo = DirectCast(ReportesGridView.GetFocusedRow(), CLS_ButtonInfo)
                    If (oButtonInfo IsNot Nothing) Then
                        Dim values As Hashtable = New Hashtable
                        'Lo primero es agregar los parametros al procedimiento almacenado
                        values.Add("REPORTE.FILTER_RESP01", AgrupacionId)
                        ' The three filter keys carry the group, year and month to the report's
                        ' stored procedure. For example, with AgrupacionId 7 and Mes 4,
                        ' FILTER_RESP01 is 7 and FILTER_RESP03 is 4.
                        values.Add("REPORTE.FILTER_RESP02", Anio)
                        values.Add("REPORTE.FILTER_RESP03", Mes)
                        Dim oCLS_Button As New CLS_Button()
                        Dim oProcess As New LORVAVEX.MINETRA.WinForms.eBook.CLS_Process
                        'Por ultimo ejecutamos
                        oProcess.ExecuteProcess(oButtonInfo, values)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExecuteReportBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub AddReportBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AddReportBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = Cursors.WaitCursor
                ' The dialog gets the same table that feeds the grid's report-name lookup, so it
                ' offers the same reports with the same id and name columns.
                Using addReportForm = New ReportSelectionForm() With {.dtReports = ReportNameRepositoryItemLookUpEdit.DataSource}
                    If addReportForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' ProgramName and ProgramSectionName are the same values LoadData filters
                        ' on, and IdConfiguracion ties the button to this group. Together they
                        ' make the new button show up after the reload. OptionTypeId is the report
                        ' picked in the dialog, and Prompt is the typed caption.
                        Dim oButtonInfo = New CLS_ButtonInfo() With {.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.ReporteLibreria, _
                                                                     .IdConfiguracion = AgrupacionId, _
                                                                     .OptionTypeId = addReportForm.ReportLookUpEdit.EditValue, _
                                                                     .ProcessType = CLS_ButtonInfo.eType.ReportGenerator, _
                                                                     .ProgramName = "Guardata", _
                                                                     .ProgramSectionName = "Reportes", _
                                                                     .Prompt = addReportForm.ButtonNameTextEdit.Text}
                        Dim oCLS_Button = New CLS_Button
                        oCLS_Button.Save(oButtonInfo)
                        ' The log entry is written only after Save returns. If Save throws,
                        ' nothing is logged and the catch shows the error.
                        CLS_BitacoraBAL.PushBitacora("Publicacion de reporte", oButtonInfo.Description, "", 0, " OK", "", "")
                        MessageBox.Show("Reporte guardado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        LoadData()
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("AddReportBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub EditBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles EditBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = Cursors.WaitCursor
                If AgrupacionId > 0 Then
                    Dim oButtonInfo = DirectCast(ReportesGridView.GetFocusedRow(), CLS_ButtonInfo)
                    If (oButtonInfo IsNot Nothing) Then
                        ' The dialog is prefilled with the row's current caption and report id, so
                        ' pressing OK without changes saves the same values back.
                        Using editReportForm = New ReportSelectionForm() With {.dtReports = ReportNameRepositoryItemLookUpEdit.DataSource}
                            editReportForm.ButtonNameTextEdit.Text = oButtonInfo.Prompt
                            editReportForm.ReportId = oButtonInfo.OptionTypeId
                            If editReportForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                'Procedemos a guardar las modificaciones.
                                oButtonInfo.Prompt = editReportForm.ButtonNameTextEdit.Text
                                oButtonInfo.OptionTypeId = editReportForm.ReportLookUpEdit.EditValue
                                Dim oCLS_Button = New CLS_Button()
                                oCLS_Button.Save(oButtonInfo)
                                MessageBox.Show("Reporte guardado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                LoadData()
                            End If
                        End Using
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("AddReportBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub DeleteBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DeleteBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = Cursors.WaitCursor
                If AgrupacionId > 0 Then
                    ' Confirmation is asked before checking for a focused row. With no row
                    ' focused, answering Yes deletes nothing.
                    If MessageBox.Show("¿Confirma que desea eliminar el reporte seleccionado?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Dim oButtonInfo = DirectCast(ReportesGridView.GetFocusedRow(), CLS_ButtonInfo)
                        If (oButtonInfo IsNot Nothing) Then
                            Dim oCLS_Button = New CLS_Button()
                            ' Deletion is by the button's Id alone. The grid is reloaded before
                            ' the success message, so the row is already gone when the user reads
                            ' it.
                            oCLS_Button.Delete(oButtonInfo.Id)
                            LoadData()
                            MessageBox.Show("Reporte borrado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("DeleteBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
#End Region
#Region "Metodos"
    ''' <summary>
    ''' The query is by example: a CLS_ButtonInfo carrying only program, section and group id serves
    ''' as the filter. Errors are caught here, so callers carry on and leave the grid as it was.
    ''' </summary>
    Private Sub LoadData()
        Try
            If AgrupacionId > 0 Then
                Dim oCLS_Button = New CLS_Button
                Dim dtResults = oCLS_Button.FindBy(New CLS_ButtonInfo() With {.ProgramName = "Guardata", .ProgramSectionName = "Reportes", .IdConfiguracion = AgrupacionId})
                ReportesGridControl.DataSource = dtResults
                ReportesGridControl.RefreshDataSource()
            Else
                MessageBox.Show("Debe especificar el id de la agrupación.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadData: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' The first column of the help table is used as the stored value and the second as the
    ''' displayed name. Grid cells holding a report id therefore show its name. If the table is
    ''' Nothing, the lookup keeps its previous source.
    ''' </summary>
    Private Sub LoadReportTable()
        Try
            Dim oBAL = New CLS_ReportBAL()
            Dim dtResults = oBAL.GetSimpleHelpTable()
            If dtResults IsNot Nothing Then
                ReportNameRepositoryItemLookUpEdit.DisplayMember = dtResults.Columns(1).ColumnName
                ReportNameRepositoryItemLookUpEdit.ValueMember = dtResults.Columns(0).ColumnName
                ReportNameRepositoryItemLookUpEdit.DataSource = dtResults
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadReportTable: {0}", ex.Message))
        End Try
    End Sub
    Private Sub PlantillasBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PlantillasBarButtonItem.ItemClick
        Try
            If MessageBox.Show("Este proceso generará plantillas de polizas ¿Confirma que desea continuar?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region
#Region "Propiedades"
    ''' <summary>
    ''' LoadData and the run, edit and delete handlers only act when this is greater than zero. With
    ''' zero, LoadData shows a message instead of querying.
    ''' </summary>
    Public Property AgrupacionId As Integer
    ''' <summary>
    ''' Anio and Mes are read only when running a report, where they become the second and third
    ''' filter values.
    ''' </summary>
    Public Property Anio As Integer
    Public Property Mes As Integer
    ''' <summary>
    ''' GroupName is read once, during Load, to build the grid caption. Changing it later does not
    ''' update the caption.
    ''' </summary>
    Public Property GroupName As String
    ''' <summary>
    ''' The getter reads only ReportesRibbonPageGroup, while the setter also sets
    ''' PlantilasRibbonPageGroup to the same value.
    ''' </summary>
    Public Property ShowConfigurationButtons As Boolean
        Get
            Return Me.ReportesRibbonPageGroup.Visible
        End Get
        Set(value As Boolean)
            Me.ReportesRibbonPageGroup.Visible = value
            Me.PlantilasRibbonPageGroup.Visible = value
        End Set
    End Property

#End Region
End Class
End Namespace
