' Loads the selected invoice records (CLS_gMaestraInfo) into the grid and runs bulk actions on the
' grid's current selection: cancelling, status refresh, unmarking the poliza and handing one
' invoice to a session. LoadGridData turns selected rows into a list with sign-adjusted amounts
' and picks the layout and toolbar from the last record. It also adds extra decimal columns, which
' SetUnboundColumnValue fills from _detailsTable; the two share the list in _boundFieldNames. The
' action handlers run only while bEnableEvents is True. Each sets it False for the duration and
' sets it back to True in Finally, so an exception or early exit does not leave the form locked.
Imports System.Globalization
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraBars
Imports eFacturasCore
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Utilidades
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports CFDLib.Bussines
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.Utilidades

Partial Public NotInheritable Class InvoiceListForm
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Rebuilds the grid from the rows selected before the call. If _maestraInfos is empty or
    ''' nothing is selected, the grid is only emptied and nothing else changes.
    ''' </summary>
    Private Sub LoadGridData(a As Object, b As System.EventArgs)
        Try
            AADBGridView.DataSource = Nothing
            If _maestraInfos IsNot Nothing AndAlso _maestraInfos.Count > 0 AndAlso AADBGridView.SelectedRowsIndexes IsNot Nothing AndAlso AADBGridView.SelectedRowsIndexes.Count > 0 Then
                Cursor = Cursors.WaitCursor
                ' The indexes are copied first because ClearSelection on the next line empties
                ' SelectedRowsIndexes.
                Dim seleccion As New List(Of Integer)(AADBGridView.SelectedRowsIndexes)
                AADBGridView.ClearSelection()
                ' The selection was just cleared, so this branch is taken whenever the outer block
                ' runs, and both buttons start disabled.
                If AADBGridView.SelectedRowsIndexes.Count = 0 Then
                    btnCancelarCFDI.Enabled = False
                    ActualizaEstatus.Enabled = False
                End If
                Dim lista As New List(Of CLS_gMaestraInfo)
                Dim simboloDeMonedaDeCFDI As String = String.Empty
                Dim origen As String = String.Empty
                Dim classGmaestra As CLS_gMaestraInfo
                For Each indexRow As Integer In seleccion
                    Dim fila As Integer = indexRow
                    ' Every record in _maestraInfos whose ID matches the row's "ID" cell is taken,
                    ' so duplicate IDs all end up in the list.
                    Dim Item As List(Of CLS_gMaestraInfo) = _maestraInfos.FindAll(Function(x As CLS_gMaestraInfo) x.ID = AADBGridView.GetRowCellValue(fila, "ID"))
                    If Item IsNot Nothing AndAlso Item.Count > 0 Then
                        For Each classGmaestra In Item
                            ' The records are processed in order and each one overwrites the
                            ' ActualizaEstatus state, so the last record decides it.
                            ' btnCancelarCFDI is only ever disabled here.
                            If (classGmaestra.Origen.Trim = "Gastos" And String.Equals(classGmaestra.TipoComprobante, "FACTURA")) Then
                                ActualizaEstatus.Enabled = True
                            Else
                                btnCancelarCFDI.Enabled = False
                                ActualizaEstatus.Enabled = False
                            End If

                            If String.Compare(classGmaestra.Origen, "Ingresos") = 0 AndAlso classGmaestra.TipoComprobante = "INGRESO" Then
                                classGmaestra.Total = classGmaestra.Total
                            ElseIf String.Compare(classGmaestra.Origen, "Gastos") = 0 AndAlso classGmaestra.TipoComprobante = "FACTURA" Then
                                ' Gastos invoices are converted by the exchange rate and made
                                ' negative; a rate of zero or less counts as 1. For example, Total
                                ' 100 at rate 20 gives -2000, and at rate 0 gives -100.
                                classGmaestra.Total = (classGmaestra.Total * If(classGmaestra.TipoDeCambio > 0, classGmaestra.TipoDeCambio, 1)) * (-1)
                            Else
                                ' Any other origin or type has Total, Subtotal and Iva forced
                                ' negative without changing their size: 50 becomes -50, and -50
                                ' stays -50.
                                classGmaestra.Total = CDbl(IIf(classGmaestra.Total < 0, classGmaestra.Total, classGmaestra.Total * (-1)))
                                classGmaestra.Subtotal = CDbl(IIf(classGmaestra.Subtotal < 0, classGmaestra.Subtotal, classGmaestra.Subtotal * (-1)))
                                classGmaestra.Iva = CDbl(IIf(classGmaestra.Iva < 0, classGmaestra.Iva, classGmaestra.Iva * (-1)))
                            End If

                            ' A cancelled record is always shown as invalid, whatever IsValid held
                            ' before.
                            If classGmaestra.Cancelado Then
                                classGmaestra.IsValid = False
                            End If
                            lista.Add(classGmaestra)
                            ' Only the last record's Origen and upper-cased TipoComprobante are
                            ' kept, and they drive the layout and toolbar below.
                            simboloDeMonedaDeCFDI = classGmaestra.Origen
                            origen = classGmaestra.TipoComprobante.Trim.ToUpper
                        Next
                    End If
                Next

                ' If no selected row matched a record, the layout and toolbar visibility stay as
                ' they were.
                If Not String.IsNullOrEmpty(simboloDeMonedaDeCFDI) Then
                    ApplyLayout(simboloDeMonedaDeCFDI)

                    ' NOMINA shows the payroll viewer and export and hides the filter, status,
                    ' cancel and acceptance actions; every other type gets the reverse set.
                    If origen = "NOMINA" Then
                        ExportarPDF.Visible = True
                        ImportarCFD.Visible = False
                        PanelFiltros.Visible = False
                        ActualizaEstatus.Visible = False
                        CancelarCFDI.Visible = False
                        AceptacionRechazoCancelacion.Visible = False
                        VerNomina.Visible = True
                    Else
                        If Not String.Equals(simboloDeMonedaDeCFDI, "Gastos".Trim) Then
                            ExportarPDF.Visible = False
                        End If
                        ImportarCFD.Visible = True
                        PanelFiltros.Visible = True
                        ActualizaEstatus.Visible = True
                        CancelarCFDI.Visible = True
                        AceptacionRechazoCancelacion.Visible = True
                        VerNomina.Visible = False
                    End If
                End If

                AADBGridView.DataSource = lista
                AADBGridView.ExpandAllGroups()
                SetProgramMessage("Cargando filtro")

                ' Adds a column for each column of _columnSource2 whose name no grid column's
                ' FieldName has yet. Grid columns that differ are counted, and the column is
                ' missing only when that count equals the total; for example, 10 of 10 columns
                ' differ.
                For Each column As DataColumn In _columnSource2.Columns
                    Dim tamañoArreglo As Integer = AADBGridView.Columns.Count
                    Dim tamañoArregloC As Integer = 0
                    For Each column2 As Columns.GridColumn In AADBGridView.Columns
                        If column.ColumnName = column2.FieldName Then
                        Else
                            tamañoArregloC += 1
                        End If
                    Next

                    If tamañoArregloC = tamañoArreglo Then

                        Dim GridColumn As Columns.GridColumn
                        GridColumn = AADBGridView.Columns.AddField(column.ColumnName)
                        GridColumn.Name = column.ColumnName
                        GridColumn.Caption = column.ColumnName

                        GridColumn.Visible = True

                        GridColumn.FieldName = column.ColumnName

                        ' The added columns are unbound decimals shown with four decimals and
                        ' summed in the footer. Their field names go into _boundFieldNames, which
                        ' is how SetUnboundColumnValue recognises them.
                        GridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Decimal
                        GridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                        GridColumn.DisplayFormat.FormatString = "n4"
                        GridColumn.SummaryItem.FieldName = GridColumn.FieldName
                        GridColumn.SummaryItem.DisplayFormat = "{0:n4}"
                        GridColumn.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                        AddHandler AADBGridView.CustomUnboundColumnData, AddressOf SetUnboundColumnValue
                        _boundFieldNames.Add(GridColumn.FieldName)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Supplies values for the columns added by LoadGridData. It takes the first _detailsTable row
    ''' that matches the record's ID and the column name and has a non-null Valor. For ID 42 and
    ''' column IEPS the filter is "ID = 42 AND Objeto = IEPS AND Valor IS NOT NULL".
    ''' </summary>
    Private Sub SetUnboundColumnValue(ByVal sender As Object, ByVal e As CustomColumnDataEventArgs)
        If _boundFieldNames.Contains(e.Column.FieldName) Then
            Dim itemDataRowCustom As DataRow() = Nothing
            If e.IsGetData Then
                Dim itemDataRow As CLS_gMaestraInfo = CType(e.Row, CLS_gMaestraInfo)
                If Not IsDBNull(itemDataRow) Then
                    itemDataRowCustom = _detailsTable.Select("ID = " & itemDataRow.ID & " AND Objeto = " & e.Column.FieldName.Trim & " AND Valor IS NOT NULL")
                End If

                ' When no detail row matches, e.Value is left unset.
                If itemDataRowCustom.Count > 0 Then
                    e.Value = Convert.ToDecimal(itemDataRowCustom(0).Item("Valor").ToString)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flips _isDirty and the filter-panel caption together. True pairs with "Ocultar panel
    ''' filtros", so the caption offers the opposite of the current state.
    ''' </summary>
    Private Sub ToggleGroupingClick(sender As Object, e As ItemClickEventArgs)
        If _isDirty Then
            _isDirty = False
            PanelFiltros.Caption = "Ver panel filtros"
        Else
            _isDirty = True
            PanelFiltros.Caption = "Ocultar panel filtros"
        End If
        AADBGridView.PerformClick()
    End Sub

    ''' <summary>
    ''' Negative row handles are not data rows, so only real records are checked. A record with
    ''' Cancelado set gets a salmon-to-seashell background.
    ''' </summary>
    Private Sub HighlightCancelledRows(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs)
        Dim view As GridView = CType(sender, GridView)
        If e.RowHandle >= 0 Then
            Dim category As Boolean = CBool(view.GetRowCellValue(e.RowHandle, view.Columns("Cancelado")))
            If category = True Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub FormatCurrencyDisplay(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs)
        ' The es-MX format is cloned so the negative pattern can be changed on a writable copy.
        Dim formatNumberInfo As NumberFormatInfo = CType(CultureInfo.CreateSpecificCulture("es-MX").NumberFormat.Clone(), NumberFormatInfo)
        formatNumberInfo.CurrencyNegativePattern = 14
        Dim total As String = String.Format(formatNumberInfo, "{0:c2}", e.Value)
        ' Every value is formatted, but only Total, Subtotal and Iva take the currency text. In
        ' es-MX, 1234.5 shows as "$1,234.50".
        If e.Column.FieldName = "Total" Or e.Column.FieldName = "Subtotal" Or e.Column.FieldName = "Iva" Then
            e.DisplayText = total
        End If
    End Sub

    Private Sub ToggleRowPreview(sender As Object, e As ItemClickEventArgs)
        If AADBGridView.OptionsView.ShowPreview = True Then
            AADBGridView.OptionsView.ShowPreview = False
        Else
            AADBGridView.OptionsView.ShowPreview = True
        End If
    End Sub

    ''' <summary>
    ''' Sends each selected invoice's XML to the provider for cancellation after a Yes/No
    ''' confirmation. Nothing happens when the whole grid is selected.
    ''' </summary>
    Private Sub CancelSelectedInvoices(sender As Object, e As ItemClickEventArgs)
        Dim itemSelected As CLS_gMaestraInfo
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If AADBGridView IsNot Nothing AndAlso AADBGridView.SelectedCount > 0 AndAlso Not AADBGridView.IsSelectedAll Then
                    Dim mCFDLogic As New CLS_gMaestraBAL
                    If MessageBox.Show("Se cancelarán las facturas seleccionadas CFDI. ¿Desea continuar?", My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        For mIndex As Integer = 0 To AADBGridView.SelectedCount - 1
                            itemSelected = TryCast(AADBGridView.GetSelectedRow(mIndex), CLS_gMaestraInfo)
                            If itemSelected IsNot Nothing Then
                                Dim factura = itemSelected.Informacion
                                Dim myRFC = New CLS_CompaniaBAL().GetCompaniaInfo().Rfc.ToUpper()
                                ' The RFC of the company is compared case-insensitively with the
                                ' invoice's emisor. On a mismatch, Exit Sub stops the loop, rows
                                ' handled before it stay saved, and Finally still restores the
                                ' guard and cursor.
                                If myRFC <> itemSelected.RFCEmisor.ToUpper() Then
                                    MessageBox.Show(String.Format("No puedes cancelar facturas cuando tu emisor no eres tú. Si el RFC de tu empresa es diferente, notifica al Soporte Técnico y lo actualizarán. Tú empresa actual es {0}.", myRFC), My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If

                                If _permissions(5) Then
                                    Dim facturaHandler = New FacturaHandler()
                                    Dim mNewArrayOfStrings As String() = {itemSelected.uuid}
                                    Dim MESSAGE As String = String.Empty
                                    itemSelected.XML = mCFDLogic.GetXML(itemSelected.ID)
                                    ' Any non-empty reply from ComercioDigitalCancelaCFDI is
                                    ' stored as the acknowledgement and counts as cancelled; an
                                    ' empty reply leaves Cancelado False.
                                    MESSAGE = facturaHandler.ComercioDigitalCancelaCFDI(itemSelected.XML)
                                    itemSelected.AcuseCancelado = MESSAGE
                                    itemSelected.Cancelado = Not String.IsNullOrEmpty(MESSAGE)
                                End If

                                ' Whatever the permission or the provider's reply, the invoice is
                                ' marked invalid, then saved and logged; it is cancelled only by a
                                ' reply.
                                itemSelected.IsValid = False
                                itemSelected.Informacion = "Cancelado"
                                mCFDLogic.Save(itemSelected)
                                CLS_BitacoraBAL.PushBitacora(Enumerador.enumOpciones.Cancel,
                                                         String.Format("{0} {1}", itemSelected.Serie,
                                                                       itemSelected.Folio), String.Empty, 0, Enumerador.enumOpciones.Facturas, itemSelected.Origen, String.Empty)
                            End If
                        Next
                        ' The guard is set True only for the RefreshGrid call and then False
                        ' again; Finally sets it True once more.
                        bEnableEvents = True
                        RefreshGrid(Me, New EventArgs())
                        bEnableEvents = False
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reloads each selected invoice's XML. Invalid ones get their amounts re-signed and are saved,
    ''' while valid ones are only counted. Company information with a nonzero Id is required first;
    ''' otherwise the thrown exception ends up in the message box.
    ''' </summary>
    Private Sub RefreshSelectedInvoices(sender As Object, e As ItemClickEventArgs)
        Dim mIndex As Integer
        Dim procesados As Integer
        Dim ultimoIndice As Integer
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If AADBGridView IsNot Nothing AndAlso AADBGridView.SelectedCount > 0 Then
                    Dim compania As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()
                    If compania Is Nothing OrElse compania.Id = 0 Then
                        Throw New Exception("No se encontró la información de la compañía.")
                    End If
                    Dim facturakProxy As New CLS_FacturakServiceProxy()
                    facturakProxy.ActiveService = facturakProxy.FacturakServiceActive()
                    Dim mMaestraBAL As New CLS_gMaestraBAL
                    Dim SelectedCFDI As CLS_gMaestraInfo
                    AADBGridView.ShowWaitForm()

                    procesados = 0
                    ultimoIndice = AADBGridView.SelectedCount - 1
                    RefrescarSeleccion.PerformClick()
                    For mIndex = 0 To AADBGridView.SelectedCount - 1
                        SelectedCFDI = TryCast(AADBGridView.GetSelectedRow(mIndex), CLS_gMaestraInfo)
                        AADBGridView.SetWaitFormCaption(String.Format("Actualizando Facturas de Gastos"))
                        ' The count is shown before it is incremented, so with 3 rows the text
                        ' reads "0 de 3", "1 de 3", then "2 de 3".
                        AADBGridView.SetWaitFormDescription(String.Format("Procesando: {0} de {1}", procesados, ultimoIndice + 1))

                        If SelectedCFDI IsNot Nothing Then
                            Dim mMaestraBalXML As New CLS_gMaestraBAL
                            SelectedCFDI.XML = mMaestraBalXML.GetXML(SelectedCFDI.ID)
                            If SelectedCFDI.IsValid Then
                                Application.DoEvents()
                                procesados += 1
                            Else
                                Dim dtdata = New DataTable()
                                Dim drdata = dtdata.NewRow()
                                drdata.Item("XML") = SelectedCFDI.XML
                                drdata.Item("FACTURA") = String.Format("{0} {1}", SelectedCFDI.Serie, SelectedCFDI.Folio)
                                dtdata.Rows.Add(drdata)
                                SelectedCFDI.Informacion = dtdata.Rows(0).Item("FACTURA").ToString().Trim()
                                SelectedCFDI.IsValid = CType(dtdata.Rows(0).Item("VALID"), Boolean)

                                ' Invalid invoices are saved with Total and Iva made positive and
                                ' Subtotal made negative. For example, Total -100, Subtotal 80 and
                                ' Iva -16 become 100, -80 and 16.
                                SelectedCFDI.Total = If(SelectedCFDI.Total < 0, SelectedCFDI.Total * (-1), SelectedCFDI.Total)
                                SelectedCFDI.Subtotal = If(SelectedCFDI.Subtotal > 0, SelectedCFDI.Subtotal * (-1), SelectedCFDI.Subtotal)
                                SelectedCFDI.Iva = If(SelectedCFDI.Iva < 0, SelectedCFDI.Iva * (-1), SelectedCFDI.Iva)
                                mMaestraBAL.Save(SelectedCFDI)
                                Application.DoEvents()
                                procesados += 1
                            End If
                        End If
                    Next

                    AADBGridView.ClearSelection()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' The wait form opened earlier is closed here only if it is still visible, so an
                ' early exception does not try to close it twice.
                bEnableEvents = True
                Cursor = Cursors.Default
                If AADBGridView.IsSplashFormVisible Then
                    AADBGridView.CloseWaitForm()
                End If
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Clears PolizaGenerada on each selected record in memory and collects the IDs as strings. The
    ''' IDs are then sent to DesmarcarPoliza in a single call, so the stored change happens after
    ''' the loop and not per row.
    ''' </summary>
    Private Sub UnmarkPolizaSelection(sender As Object, e As ItemClickEventArgs)
        Dim MListIDsEmpresa As List(Of String)
        Dim mIndex As Integer
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Cursor = Cursors.WaitCursor
                If AADBGridView IsNot Nothing AndAlso AADBGridView.SelectedCount > 0 Then
                    MListIDsEmpresa = New List(Of String)()
                    For mIndex = 0 To AADBGridView.SelectedCount - 1
                        Dim SelectedCFDI As CLS_gMaestraInfo = TryCast(AADBGridView.GetSelectedRow(mIndex), CLS_gMaestraInfo)
                        If SelectedCFDI IsNot Nothing Then
                            SelectedCFDI.PolizaGenerada = False
                            MListIDsEmpresa.Add(CStr(SelectedCFDI.ID))
                            Application.DoEvents()
                        End If
                    Next
                    _maestraBal.DesmarcarPoliza(MListIDsEmpresa)
                    AADBGridView.ClearSelection()
                End If
            Catch ex As Exception
                ' Unlike the other handlers, this one shows only the message, without the stack
                ' trace.
                MessageBox.Show(String.Format("Ocurrió un error al marcar como Poliza Generada =>" & vbCrLf & "{0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hands exactly one selected invoice to the work session and closes the form; zero rows,
    ''' several rows or no session only show a message.
    ''' </summary>
    Private Sub LaunchViewerForSelected(sender As Object, e As ItemClickEventArgs)
        Dim RegistroFactura As CLS_gMaestraInfo = Nothing
        Try
            If AADBGridView IsNot Nothing AndAlso AADBGridView.SelectedCount > 0 Then
                If AADBGridView.SelectedCount > 1 Then
                    MessageBox.Show("Únicamente puede seleccionar una factura.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If SesionId > 0 Then
                        RegistroFactura = TryCast(AADBGridView.GetSelectedRow(0), CLS_gMaestraInfo)
                        If RegistroFactura IsNot Nothing Then
                            ' The ID, emisor RFC, UUID and total are written as session variables
                            ' keyed by SesionId. These values are what the form passes on before
                            ' Close, and CStr formats the total with the current culture.
                            Dim vc As New CLS_SESS_VARS(CStr(SesionId)) With {.ConnectionString = CadenaConexion}
                            vc.putVar("ID", CStr(RegistroFactura.ID))
                            vc.putVar("RFC", RegistroFactura.RFCEmisor)
                            vc.putVar("UUID", RegistroFactura.uuid)
                            vc.putVar("CFDI_TOTAL", CStr(RegistroFactura.Total))
                            Close()
                        End If
                    Else
                        MessageBox.Show("No se ha establecido la sesión de trabajo.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show("Debe seleccionar una factura para continuar con la devolución.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch exc As Exception
            MessageBox.Show(String.Concat(exc.Message, vbCrLf, exc.StackTrace), My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
