' Ribbon-form handlers for a customer payments grid. One handler loads a year's comprobantes,
' pairs them with complement rows through a DataSet relation and binds a sorted, filtered view to
' grdRecepcionPagos; the other handlers act on that grid. Scheduling, marking paid and
' unscheduling each walk the rows in _gridSelection, reload each comprobante through
' GetComprobante, save it with PagaComprobante and copy the outcome into a grid column. Cancelling
' the focused scheduled entry and exporting XML or PDF share the bEnableEvents flag: each clears
' it on entry and restores it in Finally, so a second click during the work is ignored.
' _invoiceTable is replaced on every load.
Imports MinetraLogic.Instrucciones
Imports MinetraLogic.Operaciones.Instrucciones
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Imports LORVAVEX.MINETRA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms.Common

Partial Public NotInheritable Class InvoiceRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "[ Sub ]"

#End Region

#Region "[Event Handlers]"
    ''' <summary>
    ''' Reads the year and book from the two ribbon edit items and fetches the V_ComprobanteRepPagos
    ''' table. It sets aside rows whose UUID is the marker "ProgramadoParaPago", loads complement
    ''' rows for the remaining CP1IPT2 keys, then binds the parent view to the grid. Any exception
    ''' is caught and shown in a message box; one raised before the bind leaves the grid as it was.
    ''' </summary>
    Private Sub LoadRelatedComprobantes(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim _ComprobanteBAL As New CLS_ComprobanteBAL
            _ComprobanteBAL.ConnectionString = CONFIG.SystemConnectionString

            Dim _year As Integer = BarEditItem_VsitaAnyo.EditValue
            ' CInt of the text form throws when the value is empty or not numeric, and a Nothing
            ' EditValue fails on ToString; the Catch below turns either into the error message.
            Dim _bookId As Integer = CInt(BarEditItem_Vsita.EditValue.ToString())

            ' Years from 2008 onward pass; earlier years are rejected.
            If _year < 2008 Then
                MessageBox.Show("Debe especificar el año a partir de 2008 o mas", "Envio de correos", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Zero and negative book ids stop here with a warning, before any query runs.
            If _bookId <= 0 Then
                MessageBox.Show("Debe especificar el libro", "Envio de correos", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Dim _dtComprobantes As DataTable = _ComprobanteBAL.GetComprobantesTable("V_ComprobanteRepPagos", _year, _bookId)

            Dim _ComprobanteIptList As New List(Of DataRow)
            Dim _IptListString As String = String.Empty

            ' Each row goes to exactly one bucket: marker rows are kept aside for removal, and
            ' every other row adds its CP1IPT2 to a quoted, comma-separated list. For keys A, B
            ' and C the list grows from "'A'" to "'A', 'B'" to "'A', 'B', 'C'"; the first key
            ' takes the bare form, so no leading comma appears.
            For Each _row As DataRow In _dtComprobantes.Rows

                If _row("UUID").ToString() = "ProgramadoParaPago" Then
                    _ComprobanteIptList.Add(_row)
                    Continue For
                End If

                If _IptListString = String.Empty Then
                    _IptListString = String.Format("'{0}'", _row("CP1IPT2").ToString())
                    Continue For
                End If

                _IptListString += String.Format(", '{0}'", _row("CP1IPT2").ToString())
            Next

            ' Obtiene el complemento para saber cual está asignado a cada cliente
            Dim reader As New CLS_RecepcionPagosBAL
            ' The quoted list goes to GetComprobantesByUUIDs as one string; when every row was a
            ' marker, the list is still empty.
            Dim _dtCompReadyPago As DataTable = reader.GetComprobantesByUUIDs(_IptListString, CLS_ComprobanteInfo.eCFDDirection.Cliente)


            ' The DataView stays live over _dtComprobantes, so the marker rows removed further
            ' down also vanish from it. It sorts by CP1TIP1 ascending, then by CP1FEH5 newest
            ' first.
            Dim _dtComprobantesView As New DataView(_dtComprobantes)
            _dtComprobantesView.Sort = "CP1TIP1 asc,CP1FEH5 desc"


            ' The filter text goes inside a LIKE pattern on GrupoCliente, so typing "Nor" keeps
            ' rows whose GrupoCliente contains "Nor" anywhere; an empty box leaves the view
            ' unfiltered.
            If (txtGridFilterProgramados.Text <> String.Empty) Then _dtComprobantesView.RowFilter = String.Format("GrupoCliente like '%{0}%'", txtGridFilterProgramados.Text)


            ' The form-level _invoiceTable is replaced by the complement table on every load, and
            ' it becomes the child side of the relation built below.
            _invoiceTable = _dtCompReadyPago

            ' Removal waits until after the loop because deleting from Rows while For Each
            ' enumerates it would throw; marker rows therefore never reach the grid.
            For Each _row As DataRow In _ComprobanteIptList
                _dtComprobantes.Rows.Remove(_row)
            Next

            ' A result with no columns gets the schema that the relation and the fill loop below
            ' rely on, above all CP1IPT2 as the join key.
            If _invoiceTable.Columns.Count = 0 Then
                _invoiceTable.Columns.Add("CP1IPT2", System.Type.GetType("System.String"))
                _invoiceTable.Columns.Add("CP1TIP1", System.Type.GetType("System.String"))
                _invoiceTable.Columns.Add("CP2FEH3", System.Type.GetType("System.String"))
                _invoiceTable.Columns.Add("CP3NUM2", System.Type.GetType("System.String"))
                _invoiceTable.Columns.Add("UUID", System.Type.GetType("System.String"))
                _invoiceTable.Columns.Add("CRCSCO", System.Type.GetType("System.String"))
                _invoiceTable.Columns.Add("RevisadoComplemento", GetType(Integer))
                _invoiceTable.Columns.Add("CP1BOZ5", GetType(String))
                _invoiceTable.Columns.Add("Comentario", System.Type.GetType("System.String"))
            End If

            ' We add the relation for the complemento and cliente
            Dim _str As String = String.Format("SELECT CP1IPT2, CP1TIP1, CP2FEH3, CP3NUM2, UUID, CRCSCO, CP1BOZ5, ISNULL(RevisadoComplemento, 0) FROM [COM_DOCTO] WHERE YEAR(CP2FEH3) = {0} AND MONTH(CP2FEH3) = {1}", _year, _bookId)
            ' The query puts the year into YEAR(CP2FEH3) and the book value into MONTH(CP2FEH3);
            ' its rows drive the loop below that fills gaps in _invoiceTable.
            Dim _tableComp As DataTable = _ComprobanteBAL.GetDBTable("Comentarios", "CP1IPT2", _str)
            ' A child row is added for a key only when _invoiceTable has no row with that CP1IPT2
            ' and _dtComprobantes has one. The new row copies CP1IPT2, CP2FEH3 and CP3NUM2 from
            ' the first parent match, so a key missing from the parent table is skipped.
            For Each _rowComp As DataRow In _tableComp.Rows
                ' The key is quoted into a Select expression, so matching is exact string equality
                ' on CP1IPT2.
                Dim ArregloTempArchivos As DataRow() = _invoiceTable.Select(String.Format("CP1IPT2 = '{0}'", _rowComp("CP1IPT2")))
                If ArregloTempArchivos Is Nothing OrElse ArregloTempArchivos.Length <= 0 Then
                    ' Creamos arreglo temporal para obtener los archivos de complemento y cliente
                    Dim ArregloTemp As DataRow() = _dtComprobantes.Select(String.Format("CP1IPT2 = '{0}'", _rowComp("CP1IPT2")))
                    If Not ArregloTemp Is Nothing AndAlso ArregloTemp.Length > 0 Then
                        ' Creamos una nuevo renglon y la agregamos a la lista de elementos a crear
                        Dim rowdata As DataRow

                        rowdata = _invoiceTable.NewRow()

                        rowdata("CP1IPT2") = ArregloTemp(0).Item("CP1IPT2")
                        rowdata("CP2FEH3") = ArregloTemp(0).Item("CP2FEH3")
                        rowdata("CP3NUM2") = ArregloTemp(0).Item("CP3NUM2")
                        ' Filler rows start with RevisadoComplemento unchecked; their other
                        ' columns stay DBNull.
                        rowdata("RevisadoComplemento") = False

                        _invoiceTable.Rows.Add(rowdata)
                    End If
                End If
            Next

            ' Then we create a dataset object and add the two tables to the dataset

            _dtComprobantes.TableName = "CPD1"
            ' "CPD1" names the parent table in the DataSet; the grid is bound to its sorted,
            ' filtered view.
            _invoiceTable.TableName = "CLIENTE"

            ' A table can belong to only one DataSet, so Tables.Add throws if either table is
            ' already in another; that exception lands in the Catch.
            Dim _ds As New DataSet("LORVAVEX")

            ' Both tables must be in this DataSet before the relation is added. With
            ' createConstraints set to False, the relation creates no unique key on the parent
            ' CP1IPT2 and no foreign key, so duplicate parent keys and orphan complement rows are
            ' allowed.
            _ds.Tables.Add(_dtComprobantes)
            _ds.Tables.Add(_invoiceTable)

            ' Now we label the relation
            Dim _relacion = New DataRelation(
                "Cliente",
                _dtComprobantes.Columns("CP1IPT2"),
                _invoiceTable.Columns("CP1IPT2"),
                False)

            'And finally we add the relation to the data set

            _ds.Relations.Add(_relacion)

            ' Despliega el resultado
            grdRecepcionPagosView.BestFitColumns()

            ' Here we set the datasource asking for the cliente relationship
            grdRecepcionPagos.DataSource = _dtComprobantesView

            ' DataSource has just been set to a DataView, so this check enables btnSendMails after
            ' every load that gets this far.
            If Not IsNothing(grdRecepcionPagos.DataSource) Then
                btnSendMails.Enabled = True
            Else
                btnSendMails.Enabled = False
            End If

        Catch ex As Exception
            ' Errors are reported but not rethrown, so the event ends normally for its caller.
            MessageBox.Show(String.Format("Ocurrió el siguiente error en el proceso de recuperar información: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Cancels the scheduled payment of the single focused grid row by passing a cancellation
    ''' instruction to DeleteInstruccion; the multi-row selection is not used. Finally restores
    ''' bEnableEvents, the status text and the cursor even on error.
    ''' </summary>
    Private Sub RunReportRequest(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' With no rows or no focused row, the handler does nothing but still runs the
                ' Finally cleanup.
                If grdRecepcionPagosView.RowCount > 0 AndAlso Not grdRecepcionPagosView.GetFocusedRow() Is Nothing Then
                    Dim _libro As String = CType(grdRecepcionPagosView.GetFocusedRow(), DataRowView)("CP1NUM2").ToString() ' Libro
                    Dim _folio As String = CType(grdRecepcionPagosView.GetFocusedRow(), DataRowView)("CP3NUM2").ToString()
                    ' The UUID slot always carries the literal PROGRAMADO, whatever the row holds.
                    Dim _uuid As String = "PROGRAMADO"
                    Dim _documento As String = CType(grdRecepcionPagosView.GetFocusedRow(), DataRowView)("CP2NUM2").ToString() ' Folio de CFDi
                    Dim _docNum As String = CType(grdRecepcionPagosView.GetFocusedRow(), DataRowView)("CP2NUM6").ToString() ' Serie de complemento

                    SetProgramMessage("Cancelación de comprobante programado para pago")

                    ' The eight values fill placeholders {0} to {7} in order. The instruction text
                    ' is the Cancela prefix followed by login, password, EMPRESA, libro, uuid,
                    ' folio, documento and docNum, each preceded by "+".
                    Dim parameters() As String = {gUsuario.Login, gUsuario.Password, "EMPRESA", _libro, _uuid, _folio, _documento, _docNum}
                    DeleteInstruccion("CANCELACIONCOMPLEMENTO:INTERNO|PSCOMPRRECEPCIONPAGOSCLIENTE", [String].Format("SPCOMPRRECEPCIONPAGOSCLIENTE.Cancela+{0}+{1}+{2}+{3}+{4}+{5}+{6}+{7}", parameters))

                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("Ocurrió el siguiente error en el proceso de importar información: {0}", ex.Message))
            Finally
                SetProgramMessage([String].Empty)
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Hands the current grid selection to _invoiceService.ExportXML, using the same bEnableEvents
    ''' guard and cleanup pattern as RunReportRequest.
    ''' </summary>
    Private Sub ExportXml(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Exportando XML ...")

                _invoiceService.ExportXML(_gridSelection)

            Catch ex As Exception
                MessageBox.Show(String.Format("Ocurrió el siguiente error en el proceso de exportar archivos XML o PDF: {0}", ex.Message))
            Finally
                SetProgramMessage([String].Empty)
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Follows ExportXml but calls ExportPDF with the Cliente direction; the error text names both
    ''' XML and PDF.
    ''' </summary>
    Private Sub ExportPdf(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Exportando PDF ...")
                _invoiceService.ExportPDF(_gridSelection, CLS_ComprobanteInfo.eCFDDirection.Cliente)

            Catch ex As Exception
                MessageBox.Show(String.Format("Ocurrió el siguiente error en el proceso de exportar archivos XML o PDF: {0}", ex.Message))
            Finally
                SetProgramMessage([String].Empty)
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Marks each selected comprobante as scheduled for payment when it is neither cancelled, paid
    ''' nor already scheduled, reloading it through GetComprobante first so the checks use the
    ''' stored flags. It has no bEnableEvents guard. The DoEvents calls let the window repaint and
    ''' process input between rows.
    ''' </summary>
    Private Sub ScheduleComprobantePayments(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim hasChanges As Boolean = False
        ' A Return inside this Try still runs Finally, so the selection is cleared even when
        ' nothing was selected or the user answered No.
        Try
            Dim _comprobanteBAL As New CLS_ComprobanteBAL


            ' ---------------------------------------------------------------------
            '   Verify that at least one comprobante is selected
            ' ---------------------------------------------------------------------
            If _gridSelection.SelectedCount = 0 Then
                MessageBox.Show("Debe seleccionar al menos un comprobante")
                Return
            End If

            ' ---------------------------------------------------------------------
            '   If Selected comprobantes count is greater than 0 then show 
            '   confirmation message
            ' ---------------------------------------------------------------------
            Dim msg As String = "Está a punto de marcar como programados "
            ' With 3 selected rows, the prompt reads "Está a punto de marcar como programados 3
            ' comprobantes porque ...".
            Dim total As Integer = _gridSelection.SelectedCount

            If MessageBox.Show(msg & total.ToString() & " comprobantes porque " &
                               "está a punto de programar los comprobantes seleccionados para realizar el pago." & vbCrLf & vbCrLf &
                               "¿Desea continuar?",
                               "Marcar comprobantes como pagados", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                Return
            End If

            ' ---------------------------------------------------------------------
            '   Prepare progress bar object
            ' ---------------------------------------------------------------------
            sldControl.Visible = True
            sldControl.BringToFront()
            sldControl.Reset()
            ' MaxValue equals the selection count, and the loop calls PerformStep once per
            ' selected row, whether the row was saved or skipped.
            sldControl.MaxValue = _gridSelection.SelectedCount
            System.Windows.Forms.Application.DoEvents()
            ' ---------------------------------------------------------------------
            '   Foreach highlited row, if it is not cancelled, paid or
            '   already scheduled, then set it to scheduled
            ' ---------------------------------------------------------------------
            For rg As Integer = 0 To _gridSelection.SelectedCount - 1

                ' Each selected row needs non-null CP1NUM2 and CP3NUM2 and a WHERE column. A
                ' DBNull id or a missing column throws and jumps to the Catch; rows saved earlier
                ' stay saved.
                Dim iEntryId As Integer = CType(_gridSelection.GetSelectedRow(rg), DataRowView)("CP1NUM2")
                Dim iBookId As Integer = CType(_gridSelection.GetSelectedRow(rg), DataRowView)("CP3NUM2")
                Dim cUuid As String = CType(_gridSelection.GetSelectedRow(rg), DataRowView)("UUID").ToString()
                Dim sWhere As String = IIf(IsDBNull(CType(_gridSelection.GetSelectedRow(rg), DataRowView)("WHERE")), String.Empty, CType(_gridSelection.GetSelectedRow(rg), DataRowView)("WHERE"))

                ' get the bussiness object and the id. of comprobante for paying it
                Dim _comp As New CLS_ComprobanteInfo
                _comp.Id = iEntryId
                _comp.ComprobanteBookId = iBookId


                ' GetComprobante's result replaces the object built from the grid ids, so the
                ' flags checked below come from the stored record.
                _comp = _comprobanteBAL.GetComprobante(_comp)
                ' FolioSeries is overwritten before the checks, so every notice below shows this
                ' text followed by the folio number.
                _comp.FolioSeries = "Complemento de pagos de cliente"

                ' If is already cancelled don't care just notify
                If _comp.IsCancelled Then
                    MessageBox.Show("El comprobante: " & _comp.FolioSeries & ": " & _comp.FolioNumber & " se encuentra CANCELADO y no será marcado como pagado.",
                            "Marcar comprobante como pagado",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If _comp.IsPaid Then
                        ' If is already paid don't care just notify 
                        MessageBox.Show("El comprobante: " & _comp.FolioSeries & ": " & _comp.FolioNumber & " ya fué PREVIAMENTE PAGADO. No es posible marcarlo como programado.",
                                        "Marcar comprobante como pagado",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ElseIf _comp.IsProgramado Then
                        ' If is already scheduled don't care just notify
                        MessageBox.Show("El comprobante: " & _comp.FolioSeries & ": " & _comp.FolioNumber & " ya se encuentra PROGRAMADO para pago.",
                                        "Marcar comprobante como pagado",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        _comp.IsProgramado = True
                        ' Only a positive return from PagaComprobante sets CP2NUM5 to 1 in the
                        ' grid row and raises hasChanges; a zero or negative result leaves the row
                        ' silently unchanged.
                        If _comprobanteBAL.PagaComprobante(_comp) > 0 Then
                            CType(_gridSelection.GetSelectedRow(rg), DataRowView)("CP2NUM5") = 1
                            hasChanges = True
                        End If
                    End If
                End If
                sldControl.PerformStep()
                System.Windows.Forms.Application.DoEvents()
            Next
            sldControl.Visible = False

            ' The success message appears only when at least one row was saved; an all-skipped run
            ' ends with the per-row notices alone.
            If hasChanges Then
                MessageBox.Show("Todos los cambios han sido aplicados satisfactoriamente.", "Marcar comprobantes como programados", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error al tratar de marcar los comprobantes seleccionados como programados: " & ex.Message)
        Finally
            sldControl.Visible = False
            _gridSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Marks each selected comprobante as paid unless it is cancelled or already paid, with the
    ''' same load, check, save and grid-update flow as ScheduleComprobantePayments. A scheduled
    ''' comprobante is not excluded, and success is written to the grid's Original column instead of
    ''' CP2NUM5.
    ''' </summary>
    Private Sub MarkComprobantesPaid(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim hasChanges As Boolean = False
        Try
            Dim _comprobanteBAL As New CLS_ComprobanteBAL


            ' ---------------------------------------------------------------------
            '   Verify that at least one comprobante is selected
            ' ---------------------------------------------------------------------
            If _gridSelection.SelectedCount = 0 Then
                MessageBox.Show("Debe seleccionar al menos un comprobante")
                Return
            End If

            ' ---------------------------------------------------------------------
            '   If Selected comprobantes count is greater than 0 then show 
            '   confirmation message
            ' ---------------------------------------------------------------------
            Dim msg As String = "Está a punto de marcar como pagados "
            Dim total As Integer = _gridSelection.SelectedCount

            If MessageBox.Show(msg & total.ToString() & " comprobantes." & vbCrLf & vbCrLf &
                               "¿Desea continuar?",
                               "Marcar comprobantes como pagados", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                Return
            End If

            ' ---------------------------------------------------------------------
            '   Prepare progress bar object
            ' ---------------------------------------------------------------------
            sldControl.Visible = True
            sldControl.BringToFront()
            sldControl.Reset()
            sldControl.MaxValue = _gridSelection.SelectedCount
            System.Windows.Forms.Application.DoEvents()

            ' ---------------------------------------------------------------------
            '   Foreach highlited row, if it is not cancelled or paid,
            '   then set it to paid
            ' ---------------------------------------------------------------------
            For rg As Integer = 0 To _gridSelection.SelectedCount - 1

                ' The same preconditions apply: numeric ids and a WHERE column on every selected
                ' row, or the loop stops in the Catch after the rows already saved.
                Dim iEntryId As Integer = CType(_gridSelection.GetSelectedRow(rg), DataRowView)("CP1NUM2")
                Dim iBookId As Integer = CType(_gridSelection.GetSelectedRow(rg), DataRowView)("CP3NUM2")
                Dim cUuid As String = CType(_gridSelection.GetSelectedRow(rg), DataRowView)("UUID").ToString()
                Dim sWhere As String = IIf(IsDBNull(CType(_gridSelection.GetSelectedRow(rg), DataRowView)("WHERE")), String.Empty, CType(_gridSelection.GetSelectedRow(rg), DataRowView)("WHERE"))


                ' get the bussiness object and the id. of comprobante for paying it
                Dim _comp As New CLS_ComprobanteInfo
                _comp.Id = iEntryId
                _comp.ComprobanteBookId = iBookId


                _comp = _comprobanteBAL.GetComprobante(_comp)
                _comp.FolioSeries = "Complemento de pagos de cliente"

                ' If is already cancelled don't care, just notify
                If _comp.IsCancelled Then
                    MessageBox.Show("El comprobante: " & _comp.FolioSeries & ": " & _comp.FolioNumber & " se encuentra CANCELADO y no será marcado como pagado.",
                                    "Marcar comprobante como pagado",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf _comp.IsPaid Then
                    ' If is already paid don't care, just notify
                    MessageBox.Show("El comprobante: " & _comp.FolioSeries & ": " & _comp.FolioNumber & " ya fué PREVIAMENTE PAGADO. No es posible marcarlo como pagado.",
                                    "Marcar comprobante como pagado",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' Make the comprobante as paid
                    _comp.IsPaid = True
                    ' Original becomes 1 only when PagaComprobante returns a positive value.
                    If _comprobanteBAL.PagaComprobante(_comp) > 0 Then
                        CType(_gridSelection.GetSelectedRow(rg), DataRowView)("Original") = 1
                        hasChanges = True
                    End If
                End If
                sldControl.PerformStep()
                System.Windows.Forms.Application.DoEvents()
            Next
            sldControl.Visible = False
            ' When no row was saved, the handler ends with the per-row notices alone.
            If hasChanges Then
                MessageBox.Show("Todos los cambios han sido aplicados satisfactoriamente.", "Marcar comprobantes como programados", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error al tratar de marcar los comprobantes seleccionados como pagados: " & ex.Message)
        Finally
            ' Runs after an error as well, so a retry starts from an empty selection.
            sldControl.Visible = False
            _gridSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the scheduled flag on every selected comprobante without checking its state, saving
    ''' each through PagaComprobante and setting CP2NUM5 back to 0 on success. Cancelled and paid
    ''' comprobantes are processed like any other.
    ''' </summary>
    Private Sub CancelScheduledPayments(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim _comprobanteBAL As CLS_ComprobanteBAL = Nothing
        Dim hasChanges As Boolean = False
        Try
            ' Create a BAL for comprobantes
            _comprobanteBAL = New CLS_ComprobanteBAL


            ' ---------------------------------------------------------------------
            '   Verify that at least one comprobante is selected
            ' ---------------------------------------------------------------------
            If _gridSelection.SelectedCount = 0 Then
                MessageBox.Show("Debe seleccionar al menos un comprobante")
                Return
            End If

            ' ---------------------------------------------------------------------
            '   If Selected comprobantes count is greater than 0 then show 
            '   confirmation message
            ' ---------------------------------------------------------------------
            Dim msg As String = "Está a punto de desmarcar "
            Dim total As Integer = _gridSelection.SelectedCount

            If MessageBox.Show(msg & total.ToString() & " comprobantes." & vbCrLf & vbCrLf &
                               "¿Desea continuar?",
                               "Marcar comprobantes como pagados",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                Return
            End If


            ' ---------------------------------------------------------------------
            '   Prepare progress bar object
            ' ---------------------------------------------------------------------
            sldControl.Visible = True
            sldControl.BringToFront()
            sldControl.Reset()
            ' One step per selected row, the same sizing as the other two batch handlers.
            sldControl.MaxValue = _gridSelection.SelectedCount
            System.Windows.Forms.Application.DoEvents()

            ' ---------------------------------------------------------------------
            '   Foreach highlited row remove the payment schedule
            ' ---------------------------------------------------------------------
            For rg As Integer = 0 To _gridSelection.SelectedCount - 1

                ' A DBNull id or a missing WHERE column throws here and ends the batch in the
                ' Catch; rows processed before it keep their cleared flag.
                Dim iEntryId As Integer = CType(_gridSelection.GetSelectedRow(rg), DataRowView)("CP1NUM2")
                Dim iBookId As Integer = CType(_gridSelection.GetSelectedRow(rg), DataRowView)("CP3NUM2")
                Dim cUuid As String = CType(_gridSelection.GetSelectedRow(rg), DataRowView)("UUID").ToString()
                Dim sWhere As String = IIf(IsDBNull(CType(_gridSelection.GetSelectedRow(rg), DataRowView)("WHERE")), String.Empty, CType(_gridSelection.GetSelectedRow(rg), DataRowView)("WHERE"))

                ' get the bussiness object 
                Dim _comp As New CLS_ComprobanteInfo
                _comp.Id = iEntryId
                _comp.ComprobanteBookId = iBookId


                ' get the comprobante
                _comp = _comprobanteBAL.GetComprobante(_comp)
                _comp.FolioSeries = "Complemento de pagos de cliente"

                ' Make the comprobante as not scheduled
                _comp.IsProgramado = False
                ' CP2NUM5 returns to 0 only when PagaComprobante returns a positive value;
                ' otherwise the grid still shows the row as scheduled.
                If _comprobanteBAL.PagaComprobante(_comp) > 0 Then
                    CType(_gridSelection.GetSelectedRow(rg), DataRowView)("CP2NUM5") = 0
                    hasChanges = True
                End If
                sldControl.PerformStep()
                System.Windows.Forms.Application.DoEvents()
            Next
            sldControl.Visible = False

            If hasChanges Then
                MessageBox.Show("Todos los cambios han sido aplicados satisfactoriamente.", "Marcar comprobantes como programados", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error al tratar de desprogramar los comprobantes seleccionados para pago: " & ex.Message)
        Finally
            ' Hides the bar and clears the selection on every exit path, including an error in the
            ' middle of the batch.
            sldControl.Visible = False
            _gridSelection.ClearSelection()
        End Try
    End Sub


#End Region


End Class
