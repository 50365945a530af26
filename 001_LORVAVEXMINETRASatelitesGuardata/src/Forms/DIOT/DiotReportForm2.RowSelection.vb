' Marks or unmarks invoice rows in bulk and reacts to progress events raised while report data is
' processed. rowSelection picks the IDs to change from the first table of _reportDataSet. For each
' one it fires a SHOWSPLASH progress event and then an UPDATEISVALID event. CallBack_GralCallBack
' receives these steps by their StepCustom text and applies them to the splash, the cursor, the
' grids and the data set. A run that gets past the empty-table check ends with FINISHEDAPPLY, and
' any exception ends with ERROR; both hide the splash and reset the cursor and bEnableEvents.
' Double-clicking a pivot cell replaces the invoice grid's source with that cell's underlying
' records, linked to the rows of the second table.
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.Data
Imports System.Threading

Namespace Forms.DIOT
Partial Public Class DiotReportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' action chooses which rows flip and to what: 0 sets Aplica to True on every row where it is
    ''' False, and 1 sets it to False on every row where it is True. 2 and 3 do the same, but only
    ''' for rows whose HasError is True. Any other value leaves IDs as Nothing, so only a
    ''' FINISHEDAPPLY without a message is fired.
    ''' </summary>
    Private Sub rowSelection(ByVal action As Integer)
        Try
            ' Item(0) throws on a data set with no tables rather than returning Nothing, and that
            ' exception is reported through the ERROR step below.
            If _reportDataSet.Tables.Item(0) IsNot Nothing Then
                'Cuando tiene 0 registros no ejecuta FireEvent
                If _reportDataSet.Tables.Item(0).Rows.Count > 0 Then

                    Dim IDs As EnumerableRowCollection(Of Object) = Nothing
                    Dim bState As Boolean

                    Select Case action
                        Case 0  'Todos
                            bState = True
                            IDs = (From row In _reportDataSet.Tables.Item(0) Where row("Aplica") = False Select row("ID"))
                            Exit Select
                        Case 1  'Todos
                            bState = False
                            IDs = (From row In _reportDataSet.Tables.Item(0) Where row("Aplica") = True Select row("ID"))
                            Exit Select
                        Case 2
                            bState = True
                            IDs = (From row In _reportDataSet.Tables.Item(0) Where row("Aplica") = False And row("HasError") = True Select row("ID"))
                            Exit Select
                        Case 3
                            bState = False
                            IDs = (From row In _reportDataSet.Tables.Item(0) Where row("Aplica") = True And row("HasError") = True Select row("ID"))
                            Exit Select
                    End Select

                    ' The queries are deferred, so each ToArray call and the For Each below run
                    ' the filter over the table again.
                    If IDs IsNot Nothing AndAlso IDs.ToArray.Length > 0 Then
                        ' cont counts from 1, so for three IDs the detail text reads "Aplicando
                        ' cambios 1 de 3" through "3 de 3".
                        Dim cont As Integer = 1, total As Integer = IDs.ToArray.Length
                        For Each id In IDs
                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor, espere un momento...", .MssgDet = String.Format("Aplicando cambios {0} de {1}", cont, total)})
                            ' The ID value is sent as IntValue, and the UPDATEISVALID handler uses
                            ' IntValue as a row position in the first table.
                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEISVALID", .IntValue = id, .BoolValue = bState})
                            ' One-millisecond pause per row, so 500 rows add at least half a
                            ' second.
                            Thread.Sleep(1)
                            cont += 1
                        Next
                        ' Only this path carries MssgGral, so only a run that found rows to change
                        ' ends with a message box.
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHEDAPPLY", .MssgGral = "Proceso Finalizado correctamente"})
                    Else
                        ' No matching rows: the handler hides the splash and resets the cursor
                        ' without showing any message.
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHEDAPPLY"})
                    End If
                End If
            End If
        Catch ex As Exception
            ' The error is turned into an ERROR event, prefixed with the method name, so the
            ' handler hides the splash and shows the text.
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgError = String.Format("rowSelection: {0}", ex.Message)})
        End Try
    End Sub



    ''' <summary>
    ''' Dispatches on StepCustom and ignores any step it does not recognise. bEnableEvents is set to
    ''' True on LOAD and back to False by ERROR, FINISHED and FINISHEDAPPLY.
    ''' </summary>
    Private Sub CallBack_GralCallBack(sender As Object, e As CLS_BackgroundResponse)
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
                    ' Here IntValue is a grid row handle, and group rows are skipped because they
                    ' have no Aplica cell of their own.
                    If Not FacturasGridView.IsGroupRow(e.Response.IntValue) Then
                        FacturasGridView.SetRowCellValue(e.Response.IntValue, "Aplica", e.Response.BoolValue)
                        FacturasGridView.UnselectRow(e.Response.IntValue)
                    End If
                Case "UPDATE"
                    ' The pivot always shows the whole first table, while the grid gets whatever
                    ' table the event carries.
                    FacturasPivotGridControl.DataSource = _reportDataSet.Tables(0)
                    FacturasPivotGridControl.CollapseAll()
                    FacturasGridControl.DataSource = e.Response.TableValue
                    FacturasGridView.BestFitColumns()
                    GenerateDIOTButtonItem.Enabled = True
                    FacturasGridView.PreviewFieldName = "Mensaje"
                    FacturasGridView.Columns.Item("HasError").Visible = False
                    ' Grouping by MetodoDePago and then by Pagado gives two nested group levels,
                    ' which ExpandAllGroups then opens.
                    FacturasGridView.Columns.Item("MetodoDePago").Group()
                    FacturasGridView.Columns.Item("Pagado").Group()
                    FacturasGridView.ExpandAllGroups()

                    FacturasGridView.Columns.Item("TotalDeNotas").SummaryItem.SummaryType = SummaryItemType.Sum
                    FacturasGridView.Columns.Item("TotalDeNotas").SummaryItem.DisplayFormat = "{0:C}"
                    FacturasGridView.Columns.Item("TotalDePagos").SummaryItem.SummaryType = SummaryItemType.Sum
                    FacturasGridView.Columns.Item("TotalDePagos").SummaryItem.DisplayFormat = "{0:C}"
                    Dim column As DevExpress.XtraGrid.Columns.GridColumn
                    ' Every Double column is shown as currency with two decimals and summed in the
                    ' footer. For TotalDeNotas and TotalDePagos, this repeats the settings above
                    ' if those columns are Double.
                    For Each column In FacturasGridView.Columns
                        If column.ColumnType = GetType(Double) Then
                            column.DisplayFormat.FormatType = FormatType.Custom
                            column.DisplayFormat.FormatString = "C2"
                            column.SummaryItem.SummaryType = SummaryItemType.Sum
                            column.SummaryItem.DisplayFormat = "{0:C}"
                        End If
                    Next
                Case "UPDATECOMERCIO"
                    ComercioExteriorGridControl.DataSource = e.Response.TableValue
                    ComercioExteriorGridView.BestFitColumns()
                    IVAGridView.BestFitColumns()
                Case "UPDATEDIOT"

                    DIOTGridControl.DataSource = e.Response.TableValue
                    DIOTGridView.BestFitColumns()
                    EnabledButtons()
                    FormatTable()
                Case "UPDATEISVALID"
                    ' The pivot reads this table but only refreshes when FINISHEDAPPLY arrives.
                    _reportDataSet.Tables.Item(0).Rows(e.Response.IntValue).Item("Aplica") = e.Response.BoolValue
                Case "FINISHED"
                    If Splash.Visible Then Splash.Hide()
                    Cursor = Cursors.Default
                    bEnableEvents = False
                    If Not String.IsNullOrEmpty(e.Response.MssgGral) Then MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "FINISHEDAPPLY"
                    If Splash.Visible Then Splash.Hide()
                    Cursor = Cursors.Default
                    bEnableEvents = False
                    ' Picks up the Aplica changes written by UPDATEISVALID during the run.
                    FacturasPivotGridControl.RefreshData()
                    If Not String.IsNullOrEmpty(e.Response.MssgGral) Then MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "DrillDown"

    ''' <summary>
    ''' Builds a standalone form with a grid that fills it and shows the drill-down records. The
    ''' title carries the record count, for example "Underlying Data - 12 Records".
    ''' </summary>
    Private Function CreateDrillDownForm(ByVal dataSource As DevExpress.XtraPivotGrid.PivotDrillDownDataSource) As XtraForm
        Dim newForm As XtraForm = New XtraForm()
        Dim control As GridControl = New GridControl()
        control.Parent = newForm
        control.Dock = DockStyle.Fill
        control.DataSource = dataSource
        newForm.Bounds = New Rectangle(100, 100, 800, 400)
        Dim view As GridView = New GridView()
        control.MainView = view
        newForm.Text = String.Format("Underlying Data - {0} Records", dataSource.RowCount)
        Return newForm
    End Function
    Private Sub FacturasPivotGridControl_CellDoubleClick(sender As Object, e As DevExpress.XtraPivotGrid.PivotCellEventArgs) Handles FacturasPivotGridControl.CellDoubleClick
        Try
            Dim dataSource As DevExpress.XtraPivotGrid.PivotDrillDownDataSource
            ' Gets the records summarised by the clicked cell.
            dataSource = e.CreateDrillDownDataSource()

            Dim table As New DataTable()
            Dim typedList As System.ComponentModel.ITypedList = TryCast(dataSource, System.ComponentModel.ITypedList)

            ' If the source is not an ITypedList, the table gets no columns, the relation below
            ' fails, and the error is shown in a message box.
            If typedList IsNot Nothing Then
                ' One column per property of the drill-down source, with the same name and type,
                ' so GetValue below can read each value by column name.
                For Each pd As System.ComponentModel.PropertyDescriptor In typedList.GetItemProperties(Nothing)
                    table.Columns.Add(pd.Name, pd.PropertyType)
                Next

                For i As Integer = 0 To dataSource.RowCount - 1
                    Dim objsa As New List(Of Object)()
                    For Each column As DataColumn In table.Columns
                        objsa.Add(dataSource.GetValue(i, column.ColumnName))
                    Next

                    table.Rows.Add(objsa.ToArray())
                Next
            End If

            ' All relations are removed from the report data set, and from its second table,
            ' before that table is copied into the new set.
            _reportDataSet.Relations.Clear()
            _reportDataSet.Tables(1).ChildRelations.Clear()
            _reportDataSet.Tables(1).ParentRelations.Clear()

            Dim nds As New DataSet
            nds.Tables.Add(table)
            nds.Tables.Add(_reportDataSet.Tables(1).Copy)
            ' Relates each drill-down invoice by UUID to the copied rows whose UUIDDoctoRel
            ' matches. Because createConstraints is False, duplicate UUIDs or rows without a
            ' parent raise no error. If either column is missing, Columns returns Nothing and the
            ' constructor throws, which lands in the Catch below.
            Dim dr As New DataRelation("FacturasPagos", nds.Tables(0).Columns("UUID"), nds.Tables(1).Columns("UUIDDoctoRel"), False)
            nds.Relations.Add(dr)

            ' The invoice grid now shows only the clicked cell's records, with the related rows
            ' reachable through FacturasPagos, while the pivot keeps the full table.
            FacturasGridControl.DataSource = nds.Tables(0)
            FacturasGridView.ExpandAllGroups()

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            MessageBox.Show(String.Format("FacturasPivotGridControl_CellDoubleClick: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
End Class
End Namespace
