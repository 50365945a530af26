' Bulk toggling of the Aplica flag on the invoice rows, dispatch of background-task responses to
' the form's controls, and drill-down windows for the pivot grid. rowSelection picks row IDs from
' ds.Tables(0) by their Aplica and HasError values and reports progress and each change as
' CLS_BackgroundResponseInfo events through Callback. CallBack_GralCallBack dispatches responses
' by StepCustom, including the steps rowSelection raises, and updates the splash, cursor,
' bEnableEvents, the dataset and the grids. A LOAD step shows the wait cursor and sets
' bEnableEvents, and only a FINISHED or ERROR step hides the splash and clears them again.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base

Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraPivotGrid.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraGrid

Namespace Forms.DIOT
Partial Public Class DiotReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Metodos para realización de Background Worker "
#End Region

#Region "  Methods  "
    ''' <summary>
    ''' The action picks the rows to change and the new value: 0 checks every unchecked row, 1
    ''' unchecks every checked row, and 2 and 3 do the same but only for rows whose HasError is
    ''' True. Any other action leaves selected as Nothing, so only a FINISHED step with no message
    ''' is raised.
    ''' </summary>
    Private Sub rowSelection(ByVal action As Integer)
        Dim aplica As Boolean
        Try
            ' An empty table raises no step at all, so a splash or wait cursor set earlier stays
            ' until another FINISHED or ERROR step arrives.
            If ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim selected As EnumerableRowCollection(Of Object) = Nothing
                Select Case action
                    Case Is = 0
                        aplica = True
                        selected = From row In ds.Tables(0).AsEnumerable Where row("Aplica") = False Select row("ID")
                    Case Is = 1
                        aplica = False
                        selected = From row In ds.Tables(0).AsEnumerable Where row("Aplica") = True Select row("ID")
                    Case Is = 2
                        aplica = True
                        selected = From row In ds.Tables(0).AsEnumerable Where row("Aplica") = False And row("HasError") = True Select row("ID")
                    Case Is = 3
                        aplica = False
                        selected = From row In ds.Tables(0).AsEnumerable Where row("Aplica") = True And row("HasError") = True Select row("ID")
                End Select
                ' The query is lazy, so each ToArray runs the filter again, and tope is fixed
                ' before the loop starts.
                If selected IsNot Nothing AndAlso selected.ToArray.Length > 0 Then
                    Dim i = 1
                    Dim tope = selected.ToArray.Length
                    For Each iRow In selected
                        ' Each row raises a progress step before its change; with 120 selected
                        ' rows the description runs from "Aplicando cambios 1 de 120" to
                        ' "Aplicando cambios 120 de 120".
                        Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor, espere un momento...", .MssgDet = String.Format("Aplicando cambios {0} de {1}", i, tope)})
                        ' The row's ID goes out as IntValue, and the UPDATEISVALID branch of the
                        ' handler uses that value as the index into ds.Tables(0).Rows.
                        Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEISVALID", .IntValue = CInt(iRow), .BoolValue = aplica})
                        ' This adds 50 ms per row, so 200 rows take at least 10 seconds.
                        Threading.Thread.Sleep(50)
                        i += 1
                    Next
                    ' MssgGral is set only here, so the handler shows the information box only
                    ' when at least one row was changed.
                    Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "FINISHED", .MssgGral = "Proceso Finalizado correctamente"})
                Else
                    Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "FINISHED"})
                End If
            End If
        Catch ex As Exception
            ' Any exception ends the run with an ERROR step, which hides the splash and resets the
            ' cursor and bEnableEvents.
            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "ERROR", .MssgError = String.Format("rowSelection: {0}", ex.Message)})
        End Try
    End Sub
    ''' <summary>
    ''' Steps that match no case are ignored, and an exception while applying a step is shown in a
    ''' message box instead of being raised.
    ''' </summary>
    Private Sub CallBack_GralCallBack(ByVal sender As Object, ByVal e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "LOAD"
                    Cursor = Cursors.WaitCursor
                    bEnableEvents = True
                Case "SHOWSPLASH"
                    If Not Splash.Visible Then Splash.Show()
                    Splash.SetCaption(e.Response.MssgGral)
                    Splash.SetDescription(e.Response.MssgDet)
                Case "ERROR"
                    If Splash.Visible Then Splash.Hide()
                    Cursor = Cursors.Default
                    bEnableEvents = False
                    MessageBox.Show(e.Response.MssgError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case "UNCHECK"
                    ' IntValue is used as a row handle of the view here, and group rows are
                    ' skipped because they have no Aplica cell.
                    If Not FacturasGridView.IsGroupRow(e.Response.IntValue) Then
                        FacturasGridView.SetRowCellValue(e.Response.IntValue, "Aplica", e.Response.BoolValue)
                        FacturasGridView.UnselectRow(e.Response.IntValue)
                    End If
                Case "UPDATE"
                    Me.FacturasGridControl.DataSource = e.Response.TableValue
                    FacturasGridView.BestFitColumns()
                    GenerateDIOTButtonItem.Enabled = True
                    ' The Mensaje text is shown as a preview under each row, while HasError stays
                    ' in the data only for filtering.
                    FacturasGridView.PreviewFieldName = "Mensaje"
                    FacturasGridView.Columns("HasError").Visible = False

                    ' Grouping by MetodoDePago first and Pagado second nests the payment groups
                    ' inside each payment-method group.
                    FacturasGridView.Columns("MetodoDePago").Group()
                    FacturasGridView.Columns("Pagado").Group()
                    FacturasGridView.ExpandAllGroups()

                    FacturasGridView.Columns("TotalDeNotas").SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    FacturasGridView.Columns("TotalDeNotas").SummaryItem.DisplayFormat = "{0:C}"
                    FacturasGridView.Columns("TotalDePagos").SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    FacturasGridView.Columns("TotalDePagos").SummaryItem.DisplayFormat = "{0:C}"
                    ' Every Double column also gets a currency sum, so the two totals above are
                    ' set again if their type is Double.
                    For Each Column As Columns.GridColumn In FacturasGridView.Columns
                        If Column.ColumnType Is GetType(Double) Then
                            Column.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                            Column.SummaryItem.DisplayFormat = "{0:C}"
                        End If
                    Next
                Case "UPDATECOMERCIO"
                    Me.ComercioExteriorGridControl.DataSource = e.Response.TableValue
                    Me.ComercioExteriorGridView.BestFitColumns()
                    ' IVAGridView is only best-fitted here, and no new data source is bound to it.
                    Me.IVAGridView.BestFitColumns()
                Case "UPDATEDIOT"
                    Me.DIOTGridControl.DataSource = e.Response.TableValue
                    Me.DIOTGridView.BestFitColumns()
                    ' EnabledButtons runs before FormatTable, once the DIOT table is bound.
                    EnabledButtons()
                    FormatTable()
                Case "UPDATEISVALID"
                    ' The new value is written to the dataset itself, at the row index given by
                    ' IntValue.
                    ds.Tables(0).Rows(e.Response.IntValue)("Aplica") = e.Response.BoolValue
                Case "FINISHED"
                    If Splash.Visible Then Splash.Hide()
                    Cursor = Cursors.Default
                    bEnableEvents = False
                    ' An empty MssgGral ends the run without a message box.
                    If Not String.IsNullOrEmpty(e.Response.MssgGral) Then MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "  Begin - DrillDown Pivot  "
    ''' <summary>
    ''' Builds a dialog of 800 by 400 pixels at (100, 100) holding a docked grid bound to the
    ''' drill-down rows. The title gives the record count, for example "Underlying Data - 37
    ''' Records", and the caller must show and dispose the form.
    ''' </summary>
    Private Function CreateDrillDownForm(ByVal dataSource As PivotDrillDownDataSource) As XtraForm
        Dim drillDownForm As New DevExpress.XtraEditors.XtraForm()
        ' To display records in an end-user friendly form, add a grid control.
        ' https://www.devexpress.com/Support/Center/KB/p/B547.aspx
        Dim drillDownGrid As New DevExpress.XtraGrid.GridControl()
        drillDownGrid.Parent = drillDownForm
        drillDownGrid.Dock = System.Windows.Forms.DockStyle.Fill
        drillDownGrid.DataSource = dataSource

        Dim drillDownViewChilds As DevExpress.XtraGrid.Views.Grid.GridView

        drillDownForm.Bounds = New System.Drawing.Rectangle(100, 100, 800, 400)
        ' A new GridView is made the grid's main view, so the columns follow the fields of the
        ' drill-down source.
        drillDownViewChilds = New DevExpress.XtraGrid.Views.Grid.GridView()
        drillDownGrid.MainView = drillDownViewChilds
        drillDownForm.Text = [String].Format("Underlying Data - {0} Records", dataSource.RowCount)
        Return drillDownForm
    End Function

    Private Sub FacturasPivotGridControl_CellDoubleClick(ByVal sender As Object, ByVal e As PivotCellEventArgs)
        ' To display real data, use the CreateDrillDownDataSource method of the selected cell.
        Try
            Dim dataSource = e.CreateDrillDownDataSource()
            ' To display the underlying data, create a custom form to host the grid control,
            ' bind the grid control to the data source and show the form.
            ' A form shown with ShowDialog is not disposed when it closes, so Using disposes it,
            ' also when an error is raised.
            Using drillDownForm As XtraForm = CreateDrillDownForm(dataSource)
                drillDownForm.ShowDialog()
            End Using
        Catch ex As Exception
            ' Errors are shown to the user.
            MessageBox.Show(String.Format("FacturasPivotGridControl_CellDoubleClick: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "   Actualizacion del DGI   "
    Private Sub CuentasBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CuentasBarButtonItem.ItemClick
        ' The form is shown modally, and Using disposes it after it closes.
        Using frmAux As New xSYSALIX480010
            frmAux.ShowDialog()
        End Using
    End Sub
#End Region
End Class
End Namespace
