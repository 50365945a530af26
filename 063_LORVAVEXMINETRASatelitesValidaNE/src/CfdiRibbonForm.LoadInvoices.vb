' Event handlers for a ribbon form that lists received invoices (CFDI) for a chosen year and
' month, plus their payment-reception records. LoadInvoices fills the grid. It builds a DataSet in
' which each invoice row is related by Id to rows in the form-level _dataTable. The other handlers
' read from that grid: PreviewInvoice and SubmitInvoiceRequest use the focused row, while the
' export handlers and MarkSelectedAsPaid use the check-mark selection in _checkMarksSelection. The
' preview, mail and export handlers share the bEnableEvents flag so that only one of them runs at
' a time. They also restore the cursor and the status message in Finally blocks.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo
Imports LORVAVEX.MINETRA.WinForms.Common
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA
Imports CrystalDecisions.CrystalReports.Engine
Imports DevExpress.XtraGrid.Views.Base
Imports CrystalDecisions.Shared
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.WinForms.SpreadsheetGearUtils
Imports LORVAVEX.MINETRA.Satelites.ValidaNET.Validadores

Partial Public NotInheritable Class CfdiRibbonForm
    Inherits eBookGeneralRibbonForm

#Region " Propiedades "
#End Region

#Region " Métodos "
    ''' <summary>
    ''' Loads the full invoice identified by the focused row's Id and BookId and opens the preview
    ''' selector for it.
    ''' </summary>
    Private Sub PreviewInvoice(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim intId As Integer
        Dim intBookId As Integer
        ' The handler runs only while no other guarded handler is in progress. The flag is cleared
        ' before the work starts and restored in Finally, so an exception cannot leave the form's
        ' events disabled.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' If the grid is empty or has no focused row, the handler does nothing and shows
                ' no message.
                If InvoicesGridView.RowCount > 0 AndAlso InvoicesGridView.GetFocusedRow IsNot Nothing Then
                    ' If the focused row is not a DataRowView, TryCast yields Nothing and the Item
                    ' call throws. The Catch below then reports the error in a message box.
                    intId = CType(TryCast(InvoicesGridView.GetFocusedRow, DataRowView).Item("Id"), Integer)
                    intBookId = CType(TryCast(InvoicesGridView.GetFocusedRow, DataRowView).Item("BookId"), Integer)
                    Dim strFolio As String = "MC-Pagos"

                    Dim BAL As New CLS_ComprobanteBAL
                    Dim comprobante As New CLS_ComprobanteInfo
                    comprobante.Id = intId
                    comprobante.ComprobanteBookId = intBookId
                    ' GetComprobante's result replaces the local instance, so any value assigned
                    ' after this call is what the preview receives.
                    comprobante = BAL.GetComprobante(comprobante)

                    ' The series is set after loading, so the preview always shows "MC-Pagos" in
                    ' place of the stored series.
                    comprobante.FolioSeries = strFolio
                    CLS_FacturaPreview.ShowPreviewSelector(comprobante)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Ocurrio el siguiente error al intentar abrir el comprobante: ""{0}"".", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Validates the selected year and month, then fetches the invoices and removes those already
    ''' matched to a payment reception. Payment-state flags are set from the reception rows, and
    ''' pending payment rows are added to the reception table. Both tables are then bound, related,
    ''' to the grid.
    ''' </summary>
    Private Sub LoadInvoices(ByVal sender As Object, ByVal e As EventArgs)

        '*********************************************************
        ' cargar todos los comprobantes contenidos en tabla auxiliar
        '*********************************************************
        Dim Idelejercicio As Integer
        Dim ejerciciodos As Integer
        Try
            Dim BAL As New CLS_ComprobanteBAL
            BAL.ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
            Dim generalConfigBal As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()
            Dim _generalConfigInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = generalConfigBal.LoadGeneralConfiguracion()
            ' The year is converted with CInt and the month through pe. An empty editor value
            ' makes these conversions throw, which the Catch reports.
            Idelejercicio = CInt(YearEditor.EditValue)
            ejerciciodos = pe(MonthEditor.EditValue.ToString)

            ' Any year up to 2008 is rejected. For example, 2008 shows the warning and 2009
            ' continues.
            If Idelejercicio <= 2008 Then

                MessageBox.Show("Seleccione un ejercicio válido.", "Seleccionar Ejercicio", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' A month value of zero or less stops the load with a warning.
            If ejerciciodos <= 0 Then
                MessageBox.Show("Seleccione un mes válido.", "Seleccionar Ejercicio", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            Else
                Dim Dtb As DataTable
                ' metodos + eficientes para recuperar data 
                If Not _generalConfigInfo Is Nothing AndAlso _generalConfigInfo.Id > 0 Then
                    If _generalConfigInfo.IsDigitalizadorValidaNET Then
                        Dtb = BAL.GetComprobantesTableEx1("Id, 1 AS 'Estado de Pago'", Idelejercicio, ejerciciodos)
                    Else
                        Dtb = BAL.GetComprobantesTable("Id, 1 AS 'Estado de Pago'", Idelejercicio, ejerciciodos)
                    End If

                End If

                ' A missing or empty result still binds to the grid, which clears the previous
                ' rows, before the informational message and the early return.
                If Dtb Is Nothing OrElse Dtb.Rows.Count = 0 Then
                    InvoicesGrid.DataSource = Dtb
                    MessageBox.Show(StringResources.a(-254474051), StringResources.a(-254450494), MessageBoxButtons.OK, MessageBoxIcon.Question)
                    Exit Sub
                End If

                Dim _list As New List(Of DataRow)
                'Obtener los id de los comprobantes
                Dim _vupdate As String = String.Empty
                ' Splits the rows by their 'Estado de Pago' text. Rows reading "1" go to _list.
                ' The Ids of all other rows are joined with commas; for example, Ids 5 and 9 give
                ' "5,9".
                For Each _dr As DataRow In Dtb.Rows()
                    If _dr("Estado de Pago").ToString = "1" Then
                        _list.Add(_dr)

                    Else
                        If _vupdate = String.Empty Then
                            _vupdate = String.Format("{0}", _dr("Id").ToString)
                        Else
                            _vupdate += String.Format(",{0}", _dr("Id").ToString)
                        End If

                    End If
                Next

                Dim _repoBAL As New CLS_RecepcionPagosBAL
                ' The comma-joined Id list is sent to the reception BAL for the Received
                ' direction. The returned table holds the reception rows used by every later step.
                Dim DtbRP As DataTable = _repoBAL.GetComprobantesByUUIDs(_vupdate, CLS_ComprobanteInfo.eCFDDirection.Recibidos)
                If Dtb IsNot Nothing AndAlso Dtb.Rows.Count > 0 Then
                    Dim _view As DataView = New DataView(Dtb)
                    _view.Sort = "Folio"
                End If
                ' Each invoice row whose Id equals the UUID of some reception row, compared as
                ' strings, is deleted. The inner loop stops at the first match.
                For indice As Integer = 0 To Dtb.Rows.Count - 1
                    Dim DR As DataRow = Dtb.Rows(indice)
                    For Each drrp As DataRow In DtbRP.Rows
                        If DR("Id").ToString = drrp("UUID").ToString Then
                            DR.Delete()
                            Exit For
                        End If
                    Next
                Next

                ' The form field now points at the reception table itself, so the rows added below
                ' also appear in DtbRP.
                _dataTable = DtbRP
                '********************************************************
                For Each _drAux As DataRow In DtbRP.Rows
                    ' For every reception row, each invoice whose Folio contains that reception Id
                    ' as a substring is flagged as paid. Because this is a LIKE match, Id 12 also
                    ' matches a Folio such as "A-123".
                    Dim _drV() As DataRow = Dtb.Select(String.Format("Folio like '%{0}%'", _drAux("Id")))

                    If _drV.Length > 0 Then
                        For Each _dr As DataRow In _drV
                            ' Only touches the flag when the invoice table actually has that
                            ' column.
                            If _dr.Table.Columns("Estado de Pago") IsNot Nothing Then
                                _dr("Estado de Pago") = True
                            End If
                        Next
                    End If
                Next

                '********************************************************************************************************************
                '20151022 se evalua para guardar informacion de recepciones
                If _dataTable.Columns.Count = 0 Then

                    ' When the reception query returns no schema, the columns are created here.
                    ' This lets rows be added and gives the relation below an Id column. One
                    ' column name comes from the string resources.
                    _dataTable.Columns.Add("Id", Type.GetType("System.String"))
                    _dataTable.Columns.Add("UUID", Type.GetType("System.String"))
                    _dataTable.Columns.Add("Folio", Type.GetType("System.String"))
                    _dataTable.Columns.Add("Total", Type.GetType("System.Decimal"))
                    _dataTable.Columns.Add("Estado de Pago", Type.GetType("System.String"))
                    _dataTable.Columns.Add(StringResources.a(-254451182), Type.GetType("System.String"))
                    _dataTable.Columns.Add("Seleccion", Type.GetType("System.Boolean"))
                    _dataTable.Columns.Add("Hora-Factura", Type.GetType("System.String"))
                    _dataTable.Columns.Add("ProgramacionPago", Type.GetType("System.String"))
                End If


                ' iterar las tablas que no esten de nuestro lado
                Dim strQueryCheckRelation As String = String.Format("select Id, UUID, Folio, ComprobanteId, ComprobanteBook, Total, Timbre, FechaTimbrado from Minetra_Pagos_Comprobantes where ejercicio = {0} and Mes ={1} and estadopagado<>1", Idelejercicio, ejerciciodos)

                ' Fetches the payment records for the same year and month whose estadopagado is
                ' not 1, meaning those not yet paid.
                Dim DtbAux As DataTable = BAL.GetDBTable("Minetra_Pagos_Comprobantes", "Id", strQueryCheckRelation)
                For Each _drAux As DataRow In DtbAux.Rows
                    ' Single quotes are doubled so the Id can sit inside a filter literal. A
                    ' pending record is copied only if its Id is not already in the reception
                    ' table and does exist among the invoices. The copy takes Id, Folio and Total
                    ' from the invoice and starts unselected.
                    Dim _drV() As DataRow = _dataTable.Select(String.Format("Id = '{0}'", _drAux("Id").ToString().Replace("'", "''")))
                    If _drV Is Nothing OrElse _drV.Length <= 0 Then
                        Dim drXda() As DataRow = Dtb.Select(String.Format("Id = '{0}'", _drAux("Id").ToString().Replace("'", "''")))
                        If drXda IsNot Nothing AndAlso drXda.Length > 0 Then
                            Dim dtrow As DataRow
                            dtrow = _dataTable.NewRow
                            dtrow("Id") = drXda(0)("Id")
                            dtrow("Folio") = drXda(0)("Folio")
                            dtrow("Total") = drXda(0)("Total")
                            dtrow("Seleccion") = False
                            _dataTable.Rows.Add(dtrow)
                        End If
                    End If
                Next

                '************************************************************************************************************************

                Dtb.TableName = "pagos"
                ' These names are used to look the tables up in the DataSet, and they become the
                ' names of the DataSet's members.
                _dataTable.TableName = "pagosVencidos"

                ' ADO.NET lets a DataTable belong to only one DataSet. A new DataSet is built on
                ' each load, and both tables are added to it.
                Dim XdsPedido As New DataSet("pagosdataset")
                XdsPedido.Tables.Add(Dtb)
                XdsPedido.Tables.Add(_dataTable)
                '**************************************************************************
                ' relaciones
                '**************************************************************************
                Dim dataRelation = New DataRelation("relacion", Dtb.Columns("Id"), _dataTable.Columns("Id"), False)
                XdsPedido.Relations.Add(dataRelation)

                ' Column auto-width is turned off so that best-fit sizing keeps each column at its
                ' content width rather than squeezing the columns into the grid width.
                InvoicesGridView.OptionsView.ColumnAutoWidth = False
                InvoicesGridView.BestFitColumns(True)

                ' Llenar grid
                Dim dt0 As DataTable = XdsPedido.Tables("pagos")
                a(dt0)
                ' The grid is bound to the parent table of the DataSet, so the relation ties each
                ' invoice to its reception rows.
                InvoicesGrid.DataSource = XdsPedido.Tables("pagos")

                ' Saving history is enabled only when the grid has a data source. After the
                ' binding above, it has one.
                If IsNothing(InvoicesGrid.DataSource) = False Then
                    SaveHistoryButton.Enabled = True
                Else
                    SaveHistoryButton.Enabled = False
                End If

            End If

        Catch ex As Exception
            ' Any failure during the load, including query, conversion or relation errors, ends
            ' here with its message, and the grid keeps whatever it last had bound.
            MessageBox.Show(String.Format("Ocurrio el siguiente error al intentar hacer la consulta de recepcion: ""{0}"".", ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Builds a mail request from the focused row's recipient, folio, supplier and name columns,
    ''' whose names come from the string resources. The request is then handed to a together with a
    ''' file name.
    ''' </summary>
    Private Sub SubmitInvoiceRequest(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim strTo As String
        Dim strFolio As String
        Dim strCuerpo As String
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If InvoicesGridView.RowCount > 0 AndAlso InvoicesGridView.GetFocusedRow IsNot Nothing Then
                    strTo = TryCast(InvoicesGridView.GetFocusedRow, DataRowView).Item(StringResources.a(-254456884)).ToString
                    strFolio = TryCast(InvoicesGridView.GetFocusedRow, DataRowView).Item(StringResources.a(-254451182)).ToString
                    strCuerpo = StringResources.a(-254464439)
                    Dim strProveedor As String = TryCast(InvoicesGridView.GetFocusedRow, DataRowView).Item(StringResources.a(-254451857)).ToString
                    Dim strNombre As String = TryCast(InvoicesGridView.GetFocusedRow, DataRowView).Item(StringResources.a(-254456108)).ToString
                    Dim strId As String = TryCast(InvoicesGridView.GetFocusedRow, DataRowView).Item("Id").ToString

                    SetProgramMessage("Enviando mensaje...")
                    ' Keeps only the part of the folio that matches the resource pattern. When
                    ' nothing matches, the result is an empty string.
                    strFolio = Regex.Match(strFolio, StringResources.a(-254460068)).Value
                    ' Val returns 0 for empty or non-numeric leading text. For example, "" or
                    ' "ABC" falls back to the value derived from the row Id, while "123" is kept.
                    If Val(strFolio) = 0 Then 'En caso de que en el xml venga vacío el campo o deconocido
                        strFolio = pf(strId)
                    End If
                    ' The order of this array fixes the placeholders in the resource template: {0}
                    ' is the login, {1} the password, {2} the sender, {3} the recipient, {4} the
                    ' body, {5} the folio, {6} the supplier and {7} the name.
                    Dim args() As String = {LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Password, "info@empresa.example", strTo, strCuerpo, strFolio, strProveedor, strNombre}
                    a("MXServiciosIntegrales.Mail.doc.xml", String.Format(StringResources.a(-254464501), args))

                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Ocurrio el siguiente error al intentar enviar el correo: ""{0}"".", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Exports the XML of the check-marked invoices through the shared exporter, using the same
    ''' re-entry guard as the other handlers.
    ''' </summary>
    Private Sub ExportInvoicesXml(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Generando el archivo...")
                _invoiceExporter.ExportXML(_checkMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("Ocurrio el siguiente error al intentar exportar los XML: ""{0}"".", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Exports the PDFs of the check-marked invoices as received documents, using the same guard
    ''' pattern.
    ''' </summary>
    Private Sub ExportInvoicesPdf(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                SetProgramMessage("Generando el archivo...")
                _invoiceExporter.ExportPDF(_checkMarksSelection, CLS_ComprobanteInfo.eCFDDirection.Recibidos)

            Catch ex As Exception
                MessageBox.Show(String.Format("Ocurrio el siguiente error al intentar exportar  los XML: ""{0}"".", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' After the user confirms, each check-marked invoice is reloaded from the database. It is
    ''' skipped with a message if it is cancelled, already paid or already scheduled. Otherwise it
    ''' is marked as scheduled and paid through PagaComprobante, and on success a history record is
    ''' added and the grid row is updated.
    ''' </summary>
    Private Sub MarkSelectedAsPaid(ByVal sender As Object, ByVal e As ItemClickEventArgs)

        Dim controlCambiosSita As Boolean = False
        Dim cp As CLS_ComprobanteInfo
        Dim id As Integer
        Dim bookId As Integer
        Try
            Dim BAL As New CLS_ComprobanteBAL
            Dim numRowCount As Integer

            ' With nothing checked, a message from the string resources is shown and no invoice is
            ' processed.
            If _checkMarksSelection.SelectedCount <> 0 Then
                numRowCount = _checkMarksSelection.SelectedCount


                If MessageBox.Show("Está seguro que desea Aprobar" + " el estatus de pago para " + numRowCount.ToString + " comprobante(s) ? ", "Confirme el proceso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    PaymentProgress.Visible = True
                    PaymentProgress.BringToFront()
                    PaymentProgress.Reset()
                    ' The bar advances one step per selected row, whether the row is processed or
                    ' skipped, so it always ends at its maximum.
                    PaymentProgress.MaxValue = _checkMarksSelection.SelectedCount

                    ' Lets the form paint the progress bar before the loop starts.
                    Application.DoEvents()

                    For i As Integer = 0 To _checkMarksSelection.SelectedCount - 1
                        id = CInt(TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView)("Id"))
                        bookId = CInt(TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView)("BookId"))

                        Dim nombrearchivo As String = TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView)("Estado de Pago").ToString
                        ' A DBNull supplier becomes an empty string. IIf evaluates both branches,
                        ' and here both are plain reads of the row.
                        Dim nombre As String = CType(IIf(IsDBNull(TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView)("Proveedor")), String.Empty, TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView)("Proveedor")), String)

                        cp = New CLS_ComprobanteInfo
                        cp.Id = id
                        cp.ComprobanteBookId = bookId

                        cp = BAL.GetComprobante(cp)
                        ' The series is set before the checks below, so every message shows
                        ' "MC-Pagos" followed by the folio number.
                        cp.FolioSeries = "MC-Pagos"
                        ' The checks run in order, and only the first one that matches applies.
                        ' For example, an invoice that is both cancelled and paid gets only the
                        ' cancellation message.
                        If cp.IsCancelled Then
                            MessageBox.Show("El comprobante con Folio " + cp.FolioSeries + " - " + cp.FolioNumber + " se encuentra en estado cancelado.", StringResources.a(-254451506), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf cp.IsPaid Then
                            MessageBox.Show("El comprobante con Folio " + cp.FolioSeries + " - " + cp.FolioNumber + " ya se encuentra pagado", StringResources.a(-254451506), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf cp.IsProgramado Then
                            MessageBox.Show("El comprobante con Folio " + cp.FolioSeries + " - " + cp.FolioNumber + " se encuentra programado para pagar.", StringResources.a(-254451506), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            ' Only invoices that passed the three checks reach this branch. Both
                            ' flags are set before PagaComprobante, which writes them.
                            cp.IsProgramado = True
                            cp.EstadoPagado = 1

                            Dim resultado As Integer = BAL.PagaComprobante(cp)
                            Dim otro As New CLS_HistorialEstatusPagadoBAL
                            Dim historial As New CLS_HistorialEstatusPagadoInfo()
                            Dim estadopagobal As New ClS_EstatusPagadoBAL
                            ' The status text for state 1 is stored in the history record and
                            ' later copied into the grid row.
                            historial.Estatus = estadopagobal.GetEstado(1)
                            historial.ComprobanteBookId = bookId
                            historial.ComprobanteId = id
                            historial.UUID = cp.UUID
                            ' The history row and the grid row are written only when the update
                            ' reports at least one affected row. The success message below appears
                            ' only if this happened for at least one invoice.
                            If resultado > 0 Then
                                otro.Insert(historial)
                                ' These grid updates change only the in-memory row, so the grid
                                ' shows the new state without a reload.
                                TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView)("EstadoPagado") = 1
                                TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView)("EstadoPagadoTexto") = historial.Estatus
                                TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView)("Estado") = 0
                                controlCambiosSita = True
                            End If
                        End If
                        ' The step is taken outside the branches, so skipped invoices also advance
                        ' the bar.
                        PaymentProgress.PerformStep()
                        Application.DoEvents()

                    Next
                    PaymentProgress.Visible = False
                    ' Shown only if at least one invoice reported an update. If every invoice was
                    ' skipped or failed, no summary appears.
                    If controlCambiosSita Then
                        MessageBox.Show("Se han aprobado los pagos con éxito.", "Aprobación realizada", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            Else
                MessageBox.Show(StringResources.a(-254463749))
            End If

        Catch ex As Exception

            MessageBox.Show("Ocurrio el siguiente error al intentar aprobar el pago:" & ex.Message)
        Finally
            ' Runs on every path: after answering No, after an error or after completion. The
            ' progress bar is hidden and all check marks are cleared, so the user must select rows
            ' again.
            PaymentProgress.Visible = False
            _checkMarksSelection.ClearSelection()

        End Try

    End Sub
#End Region
End Class
