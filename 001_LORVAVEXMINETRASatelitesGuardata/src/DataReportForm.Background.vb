' Runs a pass over the invoices of a report form as a background task and applies each step the
' task raises to the grids, the pivot and the loading splash. LoadDataInBackground picks invoice
' indices from the first table of the shared _dataSet and reports progress and new flag values
' through _backgroundCallback, each step named by StepCustom. HandleBackgroundResponse receives
' those steps, writes the flags back into the same table, and finishes on "Lock" with a pivot
' refresh. Pivot drill-down records are turned into a DataTable related to the dataset's second
' table and bound to GridControl2. _dataSet must hold the invoice table first and a table with a
' Codigo column second before either path runs.
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPivotGrid
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls
Imports System.ComponentModel
Imports System.Threading

Partial Public NotInheritable Class DataReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private _layoutItem As DevExpress.XtraLayout.LayoutControlItem

#Region "Variables locales"

    '''<summary>
    ''' Variable para almacenar la consulta de facturas
    ''' </summary>
    Private _dataSet As DataSet

#End Region

#Region "Métodos auxiliares"
    ''' <summary>
    ''' Subproceso encargado de marcar las facturas según su estado de validación
    ''' </summary>
    ''' <param name="aMotivo">0 no validadas, 1 validadas, 2 no validadas y cerradas, 3 validadas y cerradas</param>
    Private Sub LoadDataInBackground(ByVal aMotivo As Integer)
        ' Any exception inside, including a _dataSet with no tables, is sent as a "Problem" step
        ' rather than thrown out of the task.
        Try

            ' Returns without raising any step; unlike the no-match branch below, no "Lock" is
            ' sent here.
            If _dataSet.Tables(0) Is Nothing OrElse _dataSet.Tables(0).Rows.Count = 0 Then
                Return
            End If

            '' Seleccionar las facturas según el motivo
            Dim DataSource As System.Data.EnumerableRowCollection(Of Object) = Nothing
            ' Result is the opposite of the Validar value the filter selects, so each pass flips
            ' the flag: case 0 picks rows with Validar False and sends True, case 3 picks
            ' validated closed rows and sends False.
            Dim Result As Boolean
            ' Values outside 0 to 3 leave DataSource as Nothing, which falls through to the plain
            ' "Lock" branch.
            Select Case aMotivo
                Case 0
                    Result = True
                    DataSource = From qTable1Row In _dataSet.Tables(0)
                                 Where qTable1Row.Item("Validar") = False
                                 Select qTable1Row.Item("Indice")
                Case 1
                    Result = False
                    DataSource = From qTable1Row In _dataSet.Tables(0)
                                 Where qTable1Row.Item("Validar") = True
                                 Select qTable1Row.Item("Indice")
                ' Cases 2 and 3 narrow cases 0 and 1 to rows whose Cerrada is also True.
                Case 2
                    Result = True
                    DataSource = From qTable1Row In _dataSet.Tables(0)
                                 Where qTable1Row.Item("Validar") = False And qTable1Row.Item("Cerrada") = True
                                 Select qTable1Row.Item("Indice")
                Case 3
                    Result = False
                    DataSource = From qTable1Row In _dataSet.Tables(0)
                                 Where qTable1Row.Item("Validar") = True And qTable1Row.Item("Cerrada") = True
                                 Select qTable1Row.Item("Indice")
            End Select


            ' The query is deferred, so ToArray here, ToArray below and the loop each run it again
            ' over the table.
            If DataSource IsNot Nothing AndAlso DataSource.ToArray.Length > 0 Then
                Dim index As Integer = 1
                ' total fixes the denominator of the progress text: three matches give
                ' "Factura(1/3)..." through "Factura(3/3)...".
                Dim total As Integer = DataSource.ToArray.Length

                For Each ID As Object In DataSource
                    ' Reportar el avance del subproceso
                    _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Display",
                                                                      .MssgGral = "Comprobando...",
                                                                      .MssgDet = String.Format("Factura({0}/{1})...", index, total)})

                    ' IntValue carries the row's Indice, and the "Segurizar" handler uses it as a
                    ' row position in Tables(0), so Indice is expected to equal that position.
                    _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Segurizar",
                                                                      .IntValue = CInt(ID),
                                                                      .BoolValue = Result})
                    ' Retardo artificial de 1 milisegundo
                    Thread.Sleep(1)
                    index += 1


                Next

                ' Reportar fin del subproceso
                _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Lock",
                                                                  .MssgGral = "Consulta de facturas recibidas..."})
            Else
                ' No MssgGral is set, so the handler closes the splash without a message box.
                _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Lock"})
            End If
        Catch ex As Exception
            '' Reportar el problema
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Problem",
                                                              .MssgError = String.Format("Problema: {0}", ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches one background response by its StepCustom name; names not listed are ignored.
    ''' "Busy", "Problem", "Checking" and "Lock" set the cursor and bEnableEvents, "Display" drives
    ''' the splash, and the other steps bind or update grid data.
    ''' </summary>
    Private Sub HandleBackgroundResponse(a As Object, b As CLS_BackgroundResponse)
        Try
            ' Verificar la etapa de la tarea en segundo plano
            Select Case b.Response.StepCustom
                Case "Busy"
                    ' Establecer el cursor de espera
                    Me.Cursor = Cursors.WaitCursor

                    ' bEnableEvents stays True while the task runs and is cleared again by
                    ' "Problem", "Checking" or "Lock".
                    Me.bEnableEvents = True
                Case "Display"
                    ' Mostrar el control de carga
                    If Not _loadingSplash.Visible Then _loadingSplash.Show()

                    ' Desplegar el estado actual
                    _loadingSplash.SetCaption(b.Response.MssgGral)
                    _loadingSplash.SetDescription(b.Response.MssgDet)
                Case "Problem"
                    ' Ocultar el control de carga
                    If _loadingSplash.Visible Then
                        _loadingSplash.Hide()
                    End If

                    ' Establecer el cursor predeterminado
                    Me.Cursor = Cursors.Default

                    Me.bEnableEvents = False

                    ' Informar la existencia de un error
                    MessageBox.Show(b.Response.MssgError, "Error",
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case "Merging"
                    ' IntValue is used as a grid row handle here; a group row has no Validar cell,
                    ' so the step is skipped for it.
                    If gridViewFacturas().IsGroupRow(b.Response.IntValue) Then Return

                    gridViewFacturas().SetRowCellValue(b.Response.IntValue, "Validar", b.Response.BoolValue)

                    gridViewFacturas().UnselectRow(b.Response.IntValue)
                ' Binds the pivot to the full invoice table and GridControl2 to the table sent by
                ' the task, then rebuilds preview, grouping and totals on the invoice view.
                Case "Cancelar"
                    ' Asignar el conjunto de datos
                    PivotGridMXST1().DataSource = _dataSet.Tables(0)

                    ' Contraer todos los grupos
                    PivotGridMXST1().CollapseAll()

                    ' Asignar los datos de los capítulos
                    GridControl2().DataSource = b.Response.TableValue
                    gridViewFacturas().BestFitColumns()

                    ' Permitir la exportación
                    barbtnExportar.Enabled = True

                    gridViewFacturas().PreviewFieldName = "Observaciones"

                    ' Ocultar al objeto
                    gridViewFacturas().Columns("Cerrada").Visible = False

                    ' Status is grouped first, so it forms the outer grouping level and Sucursal
                    ' the inner one.
                    gridViewFacturas().Columns("Status").Group()
                    gridViewFacturas().Columns("Sucursal").Group()

                    gridViewFacturas().ExpandAllGroups()

                    ' Establecer los tipos de sumarias
                    gridViewFacturas().Columns("Sub Total").SummaryItem.SummaryType = SummaryItemType.Sum
                    ' "{0}" shows the sum with no extra text; these two columns are set by name
                    ' and any Double column gets the same again in the loop below.
                    gridViewFacturas().Columns("Sub Total").SummaryItem.DisplayFormat = "{0}"

                    gridViewFacturas().Columns("Total").SummaryItem.SummaryType = SummaryItemType.Sum
                    gridViewFacturas().Columns("Total").SummaryItem.DisplayFormat = "{0}"

                    ' Every Double column gets two-decimal "n2" display and a sum summary, so
                    ' 1234.5 shows as 1,234.50 in a culture with comma grouping.
                    For Each qColumn As GridColumn In gridViewFacturas().Columns
                        If qColumn.ColumnType Is GetType(Double) Then
                            qColumn.DisplayFormat.FormatType = FormatType.Custom
                            qColumn.DisplayFormat.FormatString = "n2"

                            qColumn.SummaryItem.SummaryType = SummaryItemType.Sum
                            qColumn.SummaryItem.DisplayFormat = "{0}"
                        End If
                    Next

                Case "Validacion"
                    ' Asignar los datos del enrejado
                    GridControl1().DataSource = b.Response.TableValue

                    ' Acomodar las columnas
                    GridView21().BestFitColumns()
                    GridView31().BestFitColumns()

                ' Binds the pivot to the task's table, then enables the result pages and
                ' configures the summary columns, in that order.
                Case "Cargar"
                    ' Asignar los datos del enrejado
                    PivotGridMXST1().DataSource = b.Response.TableValue

                    ' Acomodar las columnas
                    GridView1().BestFitColumns()

                    ' Habilitar las páginas de resultados
                    Me.EnableResultPages()

                    ' Configurar las columnas de sumarias
                    Me.ConfigureSummaryColumns()

                Case "Segurizar"
                    ' Writes the flag sent by LoadDataInBackground; an IntValue outside the
                    ' table's rows raises and the outer Catch shows the error box.
                    _dataSet.Tables(0).Rows(b.Response.IntValue).Item("Validar") = b.Response.BoolValue
                Case "Checking"
                    ' Ocultar el control de carga
                    If _loadingSplash.Visible Then
                        _loadingSplash.Hide()
                    End If

                    ' Establecer el cursor predeterminado
                    Me.Cursor = Cursors.Default

                    Me.bEnableEvents = False

                    ' "Checking" and "Lock" end a run the same way and show an information box
                    ' only when a message was sent.
                    If Not String.IsNullOrEmpty(b.Response.MssgGral) Then
                        ' Informar el resultado
                        MessageBox.Show(b.Response.MssgGral, "Cancelar",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Case "Lock"
                    ' Ocultar el control de carga
                    If _loadingSplash.Visible Then
                        _loadingSplash.Hide()
                    End If

                    ' Establecer el cursor predeterminado
                    Me.Cursor = Cursors.Default

                    Me.bEnableEvents = False

                    ' Re-reads the pivot's source so Validar values written by earlier "Segurizar"
                    ' steps appear when the pivot is bound to Tables(0).
                    PivotGridMXST1().RefreshData()


                    If Not String.IsNullOrEmpty(b.Response.MssgGral) Then
                        ' Informar el resultado
                        MessageBox.Show(b.Response.MssgGral, "Cancelar",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

            End Select
        Catch ex As Exception
            ' Informar la existencia de un error
            MessageBox.Show(String.Format("Return> No fue posible recibir la información proporcionada por la tarea en segundo plano." & vbCrLf & vbCrLf & "Problema: {0}" & vbCrLf, ex.Message), "Error",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


#End Region

#Region "Métodos de tarifas plantillas"

    ''' <summary>
    ''' Copies the records behind a pivot cell into a DataTable, relates them to a copy of the
    ''' dataset's second table and binds them to GridControl2.
    ''' </summary>
    Private Sub BuildDrillDownData(ByVal sender As Object, ByVal e As PivotCellEventArgs)
        Try

            Dim ds = e.CreateDrillDownDataSource()
            Dim table As New DataTable()
            Dim PivotSource As PivotDrillDownDataSource = ds
            ' The column schema is read through the ITypedList property descriptors, giving one
            ' DataColumn per property with its name and type.
            Dim property_list As ITypedList = PivotSource
            If property_list IsNot Nothing Then
                For Each descriptor As PropertyDescriptor In property_list.GetItemProperties(Nothing)
                    table.Columns.Add(descriptor.Name, descriptor.PropertyType)
                Next

                ' Values are read by column name in the table's column order, so each array lines
                ' up with the columns it is added under.
                For i As Integer = 0 To ds.RowCount - 1
                    Dim rowValues As New List(Of Object)()
                    For Each col As DataColumn In table.Columns
                        rowValues.Add(ds.GetValue(i, col.ColumnName))
                    Next
                    table.Rows.Add(rowValues.ToArray)
                Next
            End If


            Dim _ds As DataSet
            ' The shared _dataSet keeps no relations after this; only the copy of table 1 takes
            ' part in the new relation.
            _dataSet.Relations.Clear()
            _dataSet.Tables(1).ChildRelations.Clear()
            _dataSet.Tables(1).ParentRelations.Clear()

            _ds = New DataSet
            _ds.Tables.Add(table)
            _ds.Tables.Add(_dataSet.Tables(1).Copy)


            ' With createConstraints False no unique key is put on Rango and no foreign key on
            ' Codigo, so repeated Rango values or Codigo values without a matching Rango do not
            ' make Add fail.
            Dim rel1 As New DataRelation("Relation", _ds.Tables(0).Columns("Rango"), _ds.Tables(1).Columns("Codigo"), False)
            _ds.Relations.Add(rel1)

            ' Binding the parent table lets the grid reach the related Codigo rows through the
            ' relation for each drill-down row.
            GridControl2().DataSource = _ds.Tables(0)

            gridViewFacturas().ExpandAllGroups()

        Catch ex As Exception
            ' Errors are shown in a message box, and GridControl2 keeps its previous data
            ' source.
            MessageBox.Show(String.Format("Problema: {0}", ex.Message), "Error",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a form with bounds 100,100,800,400 and a grid filling it, bound to the drill-down
    ''' source, with the record count in the caption, e.g. "Registros: 12"; showing and disposing
    ''' the form is left to the caller.
    ''' </summary>
    Private Function CreateDrillDownForm(ByVal _pivot As PivotDrillDownDataSource) As XtraForm
        Dim grid As New DevExpress.XtraGrid.GridControl
        Dim view As New DevExpress.XtraGrid.Views.Grid.GridView

        Dim form As New XtraForm
        grid.Parent = form
        grid.Dock = DockStyle.Fill
        grid.DataSource = _pivot
        form.Bounds = New Rectangle(100, 100, 800, 400)

        grid.MainView = view
        form.Text = String.Format("Registros: {0}", _pivot.RowCount)

        Return form
    End Function
#End Region

End Class
