' Runs the invoice ribbon form's Guardata and CFDI actions. Setup code shows or hides ribbon items
' from user permissions and the general configuration. The form checks an invoice's status through
' the CFDI query service, sends selected grid rows to a Guardata project database, and syncs one
' invoice's cancellation state into that database. It also attaches a PDF whose QR codes contain
' the row's UUID, and colors cancelled rows. ApplyGeneralConfiguration stores the Guardata project
' id that SendSelectedToGuardata needs, so without it the send action exits at once. Both Guardata
' paths look up the project in the local system first and ask the license service second, then
' build a SQL connection string from the project's server, user, password and database.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.EVRERA.DataAccess
Imports DevExpress.XtraBars
Imports DevExpress.XtraWaitForm
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPrinting.BarCode
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.ConsultaCFDI
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.eFacturas.eGestor.Management


Partial Public NotInheritable Class InvoiceRibbonForm
    Inherits eBookGeneralRibbonForm

#Region "Global Declarations"



#End Region


#Region "Procedimientos y Funciones"

    ''' <summary>
    ''' Maps the three permission flags onto ribbon items. Flag 0 controls new invoice, entries and
    ''' project import. Flag 1 enables the CFDI status button. Flag 2 controls Guardata import and
    ''' cancellation. A Nothing result leaves every item as the designer set it.
    ''' </summary>
    Private Sub ApplyUserPermissions()
        Try

            Dim _bal As New BusinessLayer.CLS_PermissionBAL()

            ' The result is kept in the form field _permissions, not in a local variable.
            _permissions = _bal.GetUserPermissionsOverValidaNET()
            If _permissions IsNot Nothing Then
                btnNuevaFactura.Visible = _permissions.Item(0)
                ' Bar items expose Visibility rather than Visible, so IIf turns each Boolean flag
                ' into Always or Never.
                btnEntradas.Visibility = IIf(_permissions.Item(0), BarItemVisibility.Always, BarItemVisibility.Never)
                btnGuardataImportar.Visibility = IIf(_permissions.Item(2), BarItemVisibility.Always, BarItemVisibility.Never)
                btnImportarProyecto.Visible = _permissions.Item(0)
                btnEstatusCFDI.Enabled = _permissions.Item(1)
                btnResguardoEFacturasCancelar.Enabled = _permissions.Item(2)
            End If

        Catch ex As Exception
            ' Any error is reported and swallowed, so the form still opens with the ribbon items
            ' in their designer state.
            MessageBox.Show(String.Format("Error al consultar Permisos Procnasa: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Reads the general configuration once and applies it to the ribbon. It also stores the
    ''' Guardata project id that the send action depends on.
    ''' </summary>
    Private Sub ApplyGeneralConfiguration()
        Try
            Dim bal As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL = New BusinessLayer.CLS_GeneralConfigBAL()
            Dim _config As CLS_GeneralConfigInfo = bal.LoadGeneralConfiguracion()

            If _config IsNot Nothing Then

                ' A record whose Id is 0 or less is ignored entirely, so neither the send button
                ' nor the PDF button changes.
                If _config.Id > 0 Then

                    ' SendSelectedToGuardata exits early while _guardataProjectId is 0 or less, so
                    ' setting it here is what makes sending work. The send button is only made
                    ' visible here, never hidden.
                    If _config.IdGuardataProject > 0 Then
                        Me._guardataProjectId = _config.IdGuardataProject
                        btnEnviarGuardata.Visible = True
                    End If

                    If _config.IsDigitalizadorValidaNET Then
                        btnPDFFaltante.Visibility = BarItemVisibility.Always
                    Else
                        btnPDFFaltante.Visibility = BarItemVisibility.Never
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al consultar la opción acceso a Digitalizador en la configuración Facturak: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Asks the CFDI query service for the invoice's state. It returns True for any state except
    ''' CANCELADO, and False when the invoice is cancelled, when there is no reply, or when the call
    ''' fails.
    ''' </summary>
    Public Function CheckCfdiStatus(IComprobante As CLS_ComprobanteInfo) As Boolean
        Dim _result As Boolean = False
        Try
            Using client As New ConsultaCFDIServiceClient()
                ' The query carries issuer RFC, receiver RFC, total and trimmed UUID. The total is
                ' padded to ten integer digits and six decimals, for example 1234.5 becomes
                ' 0000001234.500000.
                Dim result As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", IComprobante.EmisorRFC, IComprobante.ReceptorRfc, Convert.ToDecimal(IComprobante.Total).ToString("0000000000.000000"), IComprobante.UUID.ToString().Trim())

                Dim acuse As Acuse = client.Consulta(result)

                ' A Nothing reply leaves the result at its initial False.
                If acuse IsNot Nothing Then
                    ' The state is trimmed and upper-cased before comparing, so "cancelado " with
                    ' a trailing space also counts as cancelled.
                    If acuse.Estado.Trim().ToUpper() = "CANCELADO" Then
                        _result = False
                    Else
                        _result = True
                    End If
                End If
            End Using
        Catch ex As Exception
            ' A failed call is shown as a notice and returns False, the same value as a cancelled
            ' invoice, so callers cannot tell the two apart.
            MessageBox.Show(ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
        Return _result
    End Function


#End Region


#Region "General Functions"

    ''' <summary>
    ''' Keeps the wait panel centered whenever the form resizes. For example, a form 800 wide and a
    ''' panel 200 wide put the panel's left edge at 400 - 100 = 300. Height is worked out the same
    ''' way.
    ''' </summary>
    Private Sub CenterWaitForm(sender As Object, e As EventArgs) Handles Me.Resize
        WaitFormPanel.Location = New Point((Me.Size.Width / 2) - (WaitFormPanel.Size.Width / 2), (Me.Size.Height / 2) - (WaitFormPanel.Size.Height / 2))
    End Sub


#End Region


#Region "btnEstatusCFDI_ItemClick"

    ''' <summary>
    ''' Sends every selected grid row to the configured Guardata project. Rows without a UUID first
    ''' get one from their stored XML. Per-UUID problems are collected into one log, and rows that
    ''' import cleanly are marked as sent in the grid.
    ''' </summary>
    Private Sub SendSelectedToGuardata(sender As Object, e As ItemClickEventArgs)
        Dim _i As Integer
        Try
            ' While an import is in progress the click is ignored. The Finally block below still
            ' runs on this early exit.
            If _isImporting Then
                Exit Sub
            End If

            ' Needs at least one selected row and a project id set earlier by
            ' ApplyGeneralConfiguration.
            If _gridSelection Is Nothing OrElse _gridSelection.SelectedCount <= 0 OrElse Me._guardataProjectId <= 0 Then Exit Sub

            Dim _balLicense As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            _balLicense.LicenseServiceActive()
            ' The project is looked up in the local system first. The license service is asked
            ' only when that lookup returns Nothing.
            Dim guardataProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(Me._guardataProjectId)
            If guardataProject Is Nothing Then
                guardataProject = _balLicense.GetProject(Me._guardataProjectId)
            End If

            ' The connection string is kept in the form field _ebookConnectionString and reused
            ' for every row below.
            _ebookConnectionString = SqlHelper.BuildSQLConnectionString(guardataProject.EbookServer, guardataProject.EbookUser, guardataProject.EbookPassword, guardataProject.EbookDatabase)


            Dim _interface2Guardata As New CLS_Interface2Guardata()

            If guardataProject IsNot Nothing AndAlso guardataProject.Id > 0 Then
                ' The user confirms the number of rows; any answer other than Yes ends the action.
                If MessageBox.Show(String.Format("Se procesarán: {0} Comprobantes, ¿Desea continuar?", _gridSelection.SelectedCount), "Aveces", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub

                Dim _counter As Integer = 0

                WaitFormPanel.ShowWaitForm()

                ' The log is rebuilt on each run. If it holds any text at the end, it is shown
                ' instead of the success count.
                _logBuilder = New StringBuilder()

                For _i = 0 To _gridSelection.SelectedCount - 1

                    ' Rows with an empty UUID load their full comprobante and take a UUID from its
                    ' CFDXML through VerificaUUID. The UUID is written back into the grid row so
                    ' the next check sees it.
                    If String.IsNullOrEmpty((TryCast(_gridSelection.GetSelectedRow(_i), DataRowView))(Constantes.ColumnasComprobante.UUID).ToString().Trim()) Then

                        Dim _idComprobante As Integer = CInt(TryCast(_gridSelection.GetSelectedRow(_i), DataRowView)(Constantes.ColumnasComprobante.FolioComprobanteId)) 'Columna Id de Comprobante
                        Dim _comprobanteBookId As Integer = CInt(TryCast(_gridSelection.GetSelectedRow(_i), DataRowView)(Constantes.ColumnasComprobante.FolioComprobanteBookId))
                        Dim _serie As String = TryCast(_gridSelection.GetSelectedRow(_i), DataRowView)(Constantes.ColumnasComprobante.Serie).ToString()

                        Dim _comprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
                        Dim _comprobanteBAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                        _comprobante.Id = _idComprobante
                        _comprobante.ComprobanteBookId = _comprobanteBookId
                        _comprobante.FolioSeries = _serie
                        ' GetComprobante replaces the key-only object with the full record, whose
                        ' CFDXML is read next.
                        _comprobante = _comprobanteBAL.GetComprobante(_comprobante)

                        TryCast(_gridSelection.GetSelectedRow(_i), DataRowView)(Constantes.ColumnasComprobante.UUID) = _interface2Guardata.VerificaUUID(_idComprobante, _comprobante.CFDXML.Trim())

                    End If

                    ' A row that still has no UUID is skipped without being logged.
                    If Not String.IsNullOrEmpty((TryCast(_gridSelection.GetSelectedRow(_i), DataRowView))(Constantes.ColumnasComprobante.UUID).ToString().Trim()) Then
                        Me.WaitFormPanel.SetWaitFormCaption(String.Format("Actualizando {0} de {1}", _i + 1, _gridSelection.SelectedCount))
                        Me.WaitFormPanel.SetWaitFormDescription("Consultando Estatus...")

                        ' The same _counter is passed for every row, and its final value is what
                        ' the success message reports.
                        Dim ht = _interface2Guardata.StartImportation(CStr(TryCast(_gridSelection.GetSelectedRow(_i), DataRowView)(Constantes.ColumnasComprobante.UUID)), Me._ebookConnectionString, WaitFormPanel, Constantes.RecyclerId, _counter)

                        ' A non-empty table means problems: each key is a UUID and its value is
                        ' the message. Nothing or an empty table counts as success for that row.
                        If ht IsNot Nothing AndAlso ht.Keys.Count > 0 Then

                            For Each key As String In ht.Keys
                                _logBuilder.AppendLine(String.Format("UUID: {0}", key))
                                ' Appending an empty string turns a Nothing value into an empty
                                ' line instead of failing.
                                _logBuilder.AppendLine(ht(key) & "")
                            Next

                        Else
                            ''COLUMNA CheckGuardata
                            TryCast(_gridSelection.GetSelectedRow(_i), DataRowView)(Constantes.ColumnasComprobante.IsSent2Guardata) = 1 'si actualizo el estatus, entonces ya esta actualizado en Guardata
                            ' DoEvents lets the grid and the wait panel repaint between rows
                            ' during the long loop.
                            System.Windows.Forms.Application.DoEvents()
                        End If

                    End If

                Next

                If Not String.IsNullOrEmpty(_logBuilder.ToString()) Then
                    MessageBox.Show(_logBuilder.ToString(), "Validanet Bitácora de Errores: ", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Else
                    MessageBox.Show(String.Format("Se actualizaron {0} Comprobantes", _counter), "Validanet Bitácora de Errores: ", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If

            Else
                ' A project that resolves with an Id of 0 or less ends here. The message is shown
                ' by the Catch below.
                Throw New Exception("El proyecto de Guardata seleccionado en la opción de Importar no se encuentra registrado, notifique a su correspondiente proveedor de ERP.")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Validanet Bitácora de Errores: ", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        Finally
            ' Because this is a Finally block, every exit clears the selection and closes a
            ' visible wait panel, including the early Exit Sub ones.
            _gridSelection.ClearSelection()
            If WaitFormPanel.IsSplashFormVisible Then
                WaitFormPanel.CloseWaitForm()
            End If
        End Try
    End Sub


#End Region

#Region "Función de Cancelar a través del Servicio único Guardata"

    ''' <summary>
    ''' Makes the Guardata project database match one comprobante's cancellation state. It acts only
    ''' when the configuration names a project and automatic sending is on. The outcome is left in
    ''' _isCancellation and _isBusy.
    ''' </summary>
    Public Function SyncComprobante(IComprobace As CLS_ComprobanteInfo) As Integer

        ' Both flags are reset on entry. A call that stops early (no config, project id 0,
        ' automatic sending off, or no project found) leaves them False, and _isBusy becomes
        ' True only when the block below finishes without an exception.
        _isCancellation = False
        _isBusy = False

        ' Exceptions while loading the configuration, resolving the project or building the
        ' connection string are not caught here and reach the caller. Only the Try block below
        ' catches.
        Dim facturakConfig As CLS_GeneralConfigInfo = (CType(New BusinessLayer.CLS_GeneralConfigBAL(), LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL)).LoadGeneralConfiguracion()
        Dim _gMaestra As CLS_gMaestraInfo

        If facturakConfig IsNot Nothing Then
            If facturakConfig.IdGuardataProject > 0 Then
                If facturakConfig.IsAutomaticSending2Guardata Then

                    Dim _balLicense As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    _balLicense.LicenseServiceActive()
                    ' Same lookup as in SendSelectedToGuardata: local system first, then the
                    ' license service. If both return Nothing the method returns 0 with both flags
                    ' False.
                    Dim guardataProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(facturakConfig.IdGuardataProject)
                    If guardataProject Is Nothing Then
                        guardataProject = _balLicense.GetProject(facturakConfig.IdGuardataProject)
                    End If
                    If guardataProject Is Nothing Then Return 0


                    Dim _connectionStringGuardata As String = SqlHelper.BuildSQLConnectionString(guardataProject.EbookServer, guardataProject.EbookUser,
                                                                                                 guardataProject.EbookPassword, guardataProject.EbookDatabase)

                    Dim _interface2GuardataCore As New Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore()

                    Dim _interface2Guardata As New CLS_Interface2Guardata()

                    Dim _counter As Integer = 0

                    Try
                        Dim _gMaestraBAL As New Business.CLS_gMaestraBAL()
                        _gMaestra = New CLS_gMaestraInfo()
                        ' Looks up an existing Guardata record by UUID. Nothing or an ID of 0
                        ' means the invoice is not there yet.
                        _gMaestra = _gMaestraBAL.GetEntityObjectsByUUID(IComprobace.UUID, _connectionStringGuardata)
                        If _gMaestra IsNot Nothing AndAlso _gMaestra.ID > 0 Then

                            '' Facturas Recibidas....
                            If IComprobace.IsCancelled Then
                                _gMaestra.Cancelado = True
                                _gMaestra.Informacion = "Cancelada, proceso de Guardata"
                                _gMaestraBAL.Save(_gMaestra, Nothing, Nothing, _connectionStringGuardata)
                                '' Actualizamos la información en la Bitácora
                                Business.CLS_BitacoraBAL.PushBitacora("Factura Cancelada por Proceso Interno", String.Format("Factura: {0}{1}, no está CANCELADA en Guardata", _gMaestra.Serie, _gMaestra.Folio), String.Empty, 0, "Cancelación", _gMaestra.Origen, String.Empty)
                                _isCancellation = True
                            Else
                                _gMaestra.Cancelado = False
                                _gMaestra.Informacion = "Activa, proceso de Guardata"
                                _gMaestraBAL.Save(_gMaestra, Nothing, Nothing, _connectionStringGuardata)
                                '' Actualizamos la información en la Bitácora
                                Business.CLS_BitacoraBAL.PushBitacora("Factura Sin Cambio por Proceso Interno", String.Format("Factura: {0}{1}, no está CANCELADA en Guardata", _gMaestra.Serie, _gMaestra.Folio), String.Empty, 0, "ProcesoInterno", _gMaestra.Origen, String.Empty)
                                _isCancellation = False
                            End If

                        Else

                            ' For an invoice not yet in Guardata, a cancelled one goes through
                            ' StartCancelacion and an active one through StartImportation. Both
                            ' use the shared wait panel and recycler id, and their return values
                            ' are not examined here.
                            If IComprobace.IsCancelled Then

                                _interface2Guardata.StartCancelacion(IComprobace.UUID, _connectionStringGuardata, WaitFormPanel, Constantes.RecyclerId, _counter)
                                _isCancellation = True 'Cancelado

                            Else

                                _interface2Guardata.StartImportation(IComprobace.UUID, _connectionStringGuardata, WaitFormPanel, Constantes.RecyclerId, _counter)

                                _isCancellation = False 'Está Activa


                            End If


                        End If

                        ' Reached only when the block above finishes. After an exception the
                        ' message is shown and _isBusy stays False.
                        _isBusy = True
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End Try

                End If
            End If
        End If
    End Function

#End Region



#Region "Sincronizar PDFs"

    ''' <summary>
    ''' Links a PDF file to exactly one selected invoice. The QR codes read from the PDF's images
    ''' must contain the row's UUID. The file path is then saved on both the comprobante and its
    ''' operation, and the file is uploaded to the book server.
    ''' </summary>
    Private Sub AttachPdfFile(sender As Object, e As ItemClickEventArgs)

        Try
            If _gridSelection.SelectedCount = 0 Then
                MessageBox.Show("No hay comprobantes seleccionados, por lo menos debe seleccionar 1 comprobante electrónico", "Validanet Bitácora de Errores: ")
                Exit Sub
            End If

            ' With more than one row selected, the selection is cleared so the user must pick a
            ' single row again.
            If _gridSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("No puede seleccionar mas de una pieza electrónica, limpie {0} selección.", ""), "Validanet Bitácora de Errores: ", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                _gridSelection.ClearSelection()
                Exit Sub
            End If

            ' A row with an empty UUID exits without a message, so such rows cannot get a PDF.
            Dim _uUID As String = CStr((TryCast(_gridSelection.GetSelectedRow(0), DataRowView))(Constantes.ColumnasComprobante.UUID).ToString())

            If String.IsNullOrEmpty(_uUID) Then Exit Sub

            Dim _dialog As New OpenFileDialog
            With _dialog
                ' The filter also offers XML files, but whatever file is picked still goes through
                ' the QR check below.
                .Filter = "Archivos Pdf|*.pdf|Comprobantes electrónicos|*.xml"
                .Multiselect = False
                .Title = "Localice el archivo del PDF a asociar"
                ' The dialog's result is not read. Cancelling leaves FileName empty, which the
                ' next line catches.
                _dialog.ShowDialog()
                If String.IsNullOrEmpty(_dialog.FileName) Then Exit Sub
            End With

            ' If the row's UUID appears in the extracted QR data, the link proceeds. Otherwise the
            ' mismatch message near the end is shown.
            If (New CLS_ComprobanteBAL()).ExtraerQRDeImagenesDePDF(_dialog.FileName).Contains(_uUID) Then
                Dim serieInfo As CLS_SerieInfo = New CLS_SerieInfo()

                Dim serieBAL As New BusinessLayer.CLS_SerieBAL() With {.ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.CONN_STRING_BOOK}
                ' If no series is found, or its Id is 0 or less, nothing is saved and no message
                ' appears.
                serieInfo = serieBAL.GetSeriesBySerie(LORVAVEX.EVRERA.CONSTANTES.USER_ADMINISTRATOR, LORVAVEX.EVRERA.[GLOBAL].CONFIG.CONN_STRING_BOOK)

                If serieInfo IsNot Nothing AndAlso serieInfo.Id > 0 Then

                    Dim comprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL()
                    Dim comprobanteInfo As New CLS_ComprobanteInfo()
                    comprobanteInfo.Id = CInt(DirectCast(_gridSelection.GetSelectedRow(0), DataRowView)(Constantes.ColumnasComprobante.FolioComprobanteId))
                    comprobanteInfo.ComprobanteBookId = CInt(DirectCast(_gridSelection.GetSelectedRow(0), DataRowView)(Constantes.ColumnasComprobante.FolioComprobanteBookId))
                    Dim nombreXML As String = DirectCast(_gridSelection.GetSelectedRow(0), DataRowView)("Serie").ToString()
                    comprobanteInfo = comprobanteBAL.GetComprobante(comprobanteInfo)

                    Dim CBAL As New CLS_OperacionBAL()
                    Dim OperacionInfo As New CLS_OperacionInfo()
                    ' The operation is found from the series plus the comprobante's
                    ' OperationBookId and OperationId.
                    OperacionInfo = CBAL.GetOperacionByComprobante(serieInfo, comprobanteInfo.OperationBookId, comprobanteInfo.OperationId)

                    Dim sndXml As Boolean = True

                    ' An existing PDF path triggers a replace prompt. Answering No sets sndXml
                    ' False, so nothing is saved and no confirmation is shown.
                    If Not String.IsNullOrEmpty(OperacionInfo.PDFFile) Then

                        '' Preguntar si se reemplaza 
                        If MessageBox.Show("Ya existe un PDF asociado a la Operación ¿Desea reemplazar el localizado?", " Facturak, Asociar PDF Externo", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            sndXml = False
                        End If

                    End If

                    If OperacionInfo IsNot Nothing AndAlso OperacionInfo.Id > 0 Then
                        '' Si se elije buscar el archivo PDF para generar o reemplazar el PDF externo que se debe ver o descargar desde el botón de la Vista Previa
                        If comprobanteInfo IsNot Nothing AndAlso comprobanteInfo.Id > 0 Then
                            If sndXml Then
                                OperacionInfo.PDFFile = _dialog.FileName
                                comprobanteInfo.PDFFile = _dialog.FileName
                                ' The steps run in order: comprobante save, operation save, then
                                ' upload. If the upload throws, both saves are already made when
                                ' the Catch reports the error.
                                Dim idComprobante As Integer = comprobanteBAL.Save(comprobanteInfo, Constantes.ComprobantePDFFile)
                                Dim idOperacion As Integer = CBAL.SavePDFFile(OperacionInfo)


                                '' Para aplicar el correspondiente archivo fuera a ebook (servidor)
                                Dim fileFieldAttachmentBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL() With {.ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.CONN_STRING_BOOK}
                                ' The upload targets the operation's book, a fixed folder, the
                                ' operation id and the PDF file field, and is recorded under the
                                ' current user's initials.
                                fileFieldAttachmentBAL.UploadFile(OperacionInfo.BookId,
                                                                  Constantes.FolderPath,
                                                                  OperacionInfo.Id,
                                                                  Constantes.ComprobantePDFFileFieldId,
                                                                  LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales,
                                                                  _dialog.FileName)

                                MessageBox.Show("El archivo " & _dialog.FileName & " se asoció satisfactoriamente. ", "Validanet Bitácora de Errores: ", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                _gridSelection.ClearSelection()

                            End If
                        End If
                    End If

                End If


            Else
                MsgBox("El uuid importado desde Guardata, no coincide con la pieza electrónica en el P, ¿ " & _uUID)
            End If
            ' The chosen file name is cleared on every path that reaches this line, whether the
            ' UUID matched or not.
            _dialog.FileName = String.Empty

        Catch ex As Exception
            ' Any failure during lookup, save or upload ends here as an error notice.
            MessageBox.Show("Error al Asociar PDF: " & ex.Message, "Facturak, Notificación ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Grid RowStyle handler that paints rows flagged in the IsCancelled column with a salmon to
    ''' seashell background.
    ''' </summary>
    Private Sub HighlightFlaggedRows(sender As Object, e As RowStyleEventArgs)
        Dim View As GridView = CType(sender, GridView)
        ' Negative row handles belong to group and other non-data rows, so they are skipped.
        If e.RowHandle >= 0 Then
            Dim priority As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns(Constantes.ColumnasComprobante.IsCancelled)))
            If priority Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

End Class
