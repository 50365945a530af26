' Adds grid column setup, launching of an external program, SAT status checks and the batch send
' of checked invoices to the ebook repository to the CFDI import form. The main path starts in
' OnImportSelectedClick. For each checked row it fills GCValidaNETEnv through VerificaUUID when
' that field is empty, then passes the value to StartImportation with a connection string built
' from the Guardata project, collecting per-UUID messages in _logBuffer. SyncCancelledComprobantes
' and SendSupplierAcknowledgments both pick rows with the filter GCDeleteEFactura=0, the same flag
' the click handler sets to 1 when an import returns no messages. The click handler does nothing
' unless _guardataProjectId is above zero, and within this file only ApplyGeneralConfiguration
' assigns that field.
Imports System.Text
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Facturak.ConsultaCFDI

Partial Public NotInheritable Class CfdiImportRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Gives GCEstatusVigente a user-defined check editor that shows OK16 when checked and error16
    ''' when unchecked.
    ''' </summary>
    Private Sub ConfigureCheckColumnImages()
        Dim gridView = Me.GridView1
        ' Adding by the editor name "CheckEdit" registers a new repository item with the grid
        ' control on every call, so calling this method twice leaves two editors in the
        ' collection.
        Dim edit = TryCast(gridView.GridControl.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        edit.ImageOptions.ImageChecked = ImageResources.OK16()
        edit.ImageOptions.ImageUnchecked = ImageResources.error16()
        edit.CheckStyle = CheckStyles.UserDefined
        Dim column = gridView.Columns("GCEstatusVigente")
        column.ColumnEdit = edit
        ' A Nothing caption becomes an empty string, and any existing caption is kept as it is.
        column.Caption = If(column.Caption, String.Empty)
    End Sub
    ''' <summary>
    ''' Lowercases the name first, so matching ignores case: "ConvertirSAP" becomes "convertirsap"
    ''' and returns 5. Known names map to 1 through 12, and every other name returns 0. A Nothing
    ''' name throws at ToLower.
    ''' </summary>
    Private Function ResolveColumnIndex(ByVal name As String) As Integer
        Select Case name.ToLower()
            Case "convertirconsolidado"
                Return 1
            Case "convertirdirectorio", ("convertirdirectorio")
                Return 2
            Case "convertirsicoss"
                Return 3
            Case "convertiroffis"
                Return 4
            Case "convertirsap"
                Return 5
            Case "convertirnavision"
                Return 6
            Case "convertirnominaserver"
                Return 7
            Case "convertirforzaventas"
                Return 8
            Case "convertirbees"
                Return 9
            Case "convertirwindowsft"
                Return 10
            Case "convertirdigitalizador"
                Return 11
            Case "convertirnominaweb"
                Return 12
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Uses the same editor pattern for GCValidaNET, but only sets a checked picture, so the
    ''' unchecked state has no image assigned here.
    ''' </summary>
    Private Sub ConfigureCheckColumnPicture()
        Dim gridView = Me.GridView1
        Dim edit = TryCast(gridView.GridControl.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        edit.PictureChecked = ImageResources.error16()
        edit.CheckStyle = CheckStyles.UserDefined
        Dim column = gridView.Columns("GCValidaNET")
        column.ColumnEdit = edit
        column.Caption = If(column.Caption, String.Empty)
    End Sub
    Private Sub AddReadOnlyGridColumn()
        ' Name and FieldName are both "GCEstadoDeFase", so the lookup by that string further down
        ' finds the column added here.
        Dim column As New GridColumn() With {.Name = "GCEstadoDeFase", .Caption = "Estado sin Importar", .FieldName = "GCEstadoDeFase"}
        ' AllowEdit False together with ReadOnly True means the cell can neither open an editor
        ' nor accept a value.
        column.OptionsColumn.AllowEdit = False
        column.OptionsColumn.ReadOnly = True
        Me.GridView1.Columns.Add(column)
        Dim edit = TryCast(Me.GridView1.GridControl.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        edit.PictureChecked = ImageResources.processing()
        edit.CheckStyle = CheckStyles.UserDefined
        column = Me.GridView1.Columns("GCEstadoDeFase")
        column.ColumnEdit = edit
        ' The caption "Estado sin Importar" set above is not Nothing, so this line keeps it.
        column.Caption = If(column.Caption, String.Empty)
    End Sub
    ''' <summary>
    ''' Starts the given program with the logged-in user's login and password and cfArgument on its
    ''' command line. Any failure shows a notice naming the path. Dispose in Finally releases only
    ''' the Process object, so a program that has already started keeps running.
    ''' </summary>
    Public Sub LaunchExternalTool(ByVal applicationPath As String, ByVal cfArgument As String)
        Dim processo As New System.Diagnostics.Process
        Try
            Dim TipoAplicacion As String
            Select Case applicationPath
                Case Else
                    ' InStrRev is 1-based, so the substring keeps the folder with its trailing
                    ' backslash: "C:\Tools\app.exe" has its last "\" at position 9, which gives
                    ' "C:\Tools\". A path with no backslash gives 0 and an empty working
                    ' directory.
                    TipoAplicacion = applicationPath.Substring(0, InStrRev(applicationPath, "\"))
            End Select

            Dim myProcessStartInfo As New System.Diagnostics.ProcessStartInfo(applicationPath)
            myProcessStartInfo.WorkingDirectory = TipoAplicacion
            ' The result has the form UU="<login>",UP="<password>" CF=<cfArgument>. Trim removes
            ' only leading and trailing spaces, for example when cfArgument is empty.
            myProcessStartInfo.Arguments = String.Format("UU=""{0}"",UP=""{1}"" CF={2}", LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, LORVAVEX.EVRERA.GLOBAL.gUsuario.Password, cfArgument).Trim
            processo.StartInfo = myProcessStartInfo
            processo.Start()

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("No fue posible ejecutar la aplicación --" & applicationPath, "Aviso", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        Finally
            processo.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Picks the rows whose GCValidaNETEnv equals envio and that are not flagged for deletion. It
    ''' rebuilds each comprobante from its stored XML, asks SAT for its status, and writes new
    ''' cancellation flags only when the status string is recognised. envio is put into the filter
    ''' without quotes, so it must be a literal that the DataTable expression syntax accepts, such
    ''' as a number.
    ''' </summary>
    Public Sub SyncCancelledComprobantes(ByVal envio As String)
        Dim BLL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
        Dim comprobante As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo
        Dim book As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim rows As DataRow()
        Dim vigente As Boolean
        Dim cambioEstatus As Boolean
        Dim cancelado = False
        Dim canceladoAnterior = False
        rows = Me._comprobanteTable.Select("GCValidaNETEnv=" & envio & " and GCDeleteEFactura=0")
        For j As Integer = 0 To rows.Length - 1
            Dim row As DataRow = rows(j)
            vigente = True
            cambioEstatus = False

            comprobante.Id = CInt(row.Item("GCComprobanteId").ToString)
            comprobante.ComprobanteBookId = CInt(row.Item("GCEmisorBookId").ToString)

            ' From here on, comprobante is whatever GetComprobante returns for the row's GCCFDXML,
            ' so every later field comes from that result.
            comprobante = BLL.GetComprobante(row.Item("GCCFDXML").ToString, "2")
            ' This value is captured before any update so that it can be compared with the
            ' reloaded record further down.
            canceladoAnterior = comprobante.IsCancelled
            Dim estatus = BLL.EstatusAnteSAT(comprobante.EmisorRFC, comprobante.ReceptorRfc, 0, comprobante.UUID)
            ' The placeholder series "Sin Serie" is blanked before the record can be saved.
            If comprobante.FolioSeries = "Sin Serie" Then
                comprobante.FolioSeries = ""
            End If
            ' Only two status strings change anything. "CANCELADO" marks the comprobante
            ' cancelled, and "N - Cancelado" marks it active again. Any other status leaves
            ' cambioEstatus False, and the row is skipped.
            If estatus = "N - Cancelado" Or estatus = "CANCELADO" Then
                cambioEstatus = True
                If estatus = "N - Cancelado" Then
                    vigente = True
                End If
                If estatus = "CANCELADO" Then
                    vigente = False
                End If
            End If

            If cambioEstatus Then
                If Not vigente Then
                    ' A timestamp is set only on the first transition into cancelled, so a date
                    ' that is already stored is kept.
                    If Not comprobante.isCancelledSAT Then
                        comprobante.CancelledOnSAT = DateTime.Now()
                    End If
                    If Not comprobante.IsCancelled Then
                        comprobante.CancelledOn = DateTime.Now()
                    End If
                    comprobante.IsCancelled = True
                    comprobante.isCancelledSAT = True
                Else
                    comprobante.IsCancelled = False
                    comprobante.isCancelledSAT = False
                End If

                ' The reload by UUID and the Guardata update happen only when
                ' SetComprobanteVigente reports more than zero; otherwise the row gets no further
                ' work.
                If BLL.SetComprobanteVigente(comprobante) > 0 Then
                    comprobante = BLL.GetComprobante(comprobante.UUID, "2")
                    cancelado = comprobante.IsCancelled
                    ' canceladoAnterior holds the state loaded before the update, so SyncInvoice runs
                    ' only when the reloaded record's cancellation state changed.
                    If canceladoAnterior <> cancelado Then
                        SyncInvoice(comprobante)
                    End If
                    ' When _importSucceeded is False, the Guardata flag saved next is the value
                    ' already on the reloaded comprobante.
                    If _importSucceeded Then
                        comprobante.IsCancelledInGuardata = _guardataCancelled
                    End If
                    BLL.SetEstatusDeComprobanteRespectoAGuardata(comprobante)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs only when ImportCFDXMLTable has at least one current row with GCDeleteEFactura=0, but
    ''' it hands the whole table to EnviaAcuseAProveedores. Any exception ends the method without a
    ''' message.
    ''' </summary>
    Private Sub SendSupplierAcknowledgments()
        Dim rows As DataRow()
        Try
            SetProgramMessage("Enviando notificaciones a Proveedores...")
            rows = _importCfdBal.ImportCFDXMLTable.Select("GCDeleteEFactura=0", String.Empty, DataViewRowState.CurrentRows)
            If rows IsNot Nothing Then
                If rows.Length > 0 Then
                    Dim importCfd As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_ImportCFD
                    importCfd.EnviaAcuseAProveedores(_importCfdBal.ImportCFDXMLTable)
                End If
            End If
        Catch ex As Exception
            Return
        End Try
    End Sub
    Private Sub OnImportSelectedClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' Returning here still runs the Finally block, so the check selection is cleared even
            ' though nothing was sent.
            If Me._isExporting Then
                Return
            End If
            ' Without checked rows or a Guardata project id above zero, the handler only clears
            ' the selection and exits.
            If Me._checkMarksSelection IsNot Nothing AndAlso Me._checkMarksSelection.SelectedCount > 0 AndAlso Me._guardataProjectId > 0 Then
                Dim licenseProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

                licenseProxy.LicenseServiceActive()
                ' Looks the project up locally first and falls back to the license service; a
                ' missing project, or one whose Id is 0, reaches the exception below and is shown
                ' as a notice.
                Dim project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(Me._guardataProjectId)

                If project Is Nothing Then
                    project = licenseProxy.GetProject(Me._guardataProjectId)
                End If

                Dim guardata As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Interface2Guardata = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Interface2Guardata
                If project IsNot Nothing AndAlso project.Id > 0 Then
                    ' The connection string is kept in a field and passed to every
                    ' StartImportation call in the loop.
                    Me._ebookConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)

                    If MessageBox.Show(String.Format("¿Desea enviar al repositorio de XML,PDF o Imagen de ebook {0} factura(s)?", Me._checkMarksSelection.SelectedCount), "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Dim index As Integer, imported As Integer = 0
                        Me.ShowWaitForm()
                        Me._logBuffer = New StringBuilder()
                        For index = 0 To Me._checkMarksSelection.SelectedCount - 1
                            ' First stage for each row: a row without a GCValidaNETEnv value loads
                            ' its comprobante by id, book and folio, and the value VerificaUUID
                            ' returns for its XML is written back into the row.
                            If String.IsNullOrEmpty(TryCast(Me._checkMarksSelection.GetSelectedRow(index), DataRowView).Item("GCValidaNETEnv").ToString.Trim) Then
                                Dim comprobanteId As Integer = CInt(TryCast(Me._checkMarksSelection.GetSelectedRow(index), DataRowView).Item("GCComprobanteId"))
                                Dim comprobante As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo
                                Dim comprobanteBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                                comprobante.Id = comprobanteId
                                comprobante.ComprobanteBookId = CInt(TryCast(Me._checkMarksSelection.GetSelectedRow(index), DataRowView).Item("GCEmisorBookId"))
                                comprobante.FolioSeries = TryCast(Me._checkMarksSelection.GetSelectedRow(index), DataRowView).Item("GCFolio").ToString
                                comprobante = comprobanteBAL.GetComprobante(comprobante)
                                TryCast(Me._checkMarksSelection.GetSelectedRow(index), DataRowView).Item("GCValidaNETEnv") = guardata.VerificaUUID(comprobanteId, comprobante.CFDXML.Trim)
                            End If

                            ' Rows that are still empty after VerificaUUID are skipped without a
                            ' message.
                            If Not String.IsNullOrEmpty(TryCast(Me._checkMarksSelection.GetSelectedRow(index), DataRowView).Item("GCValidaNETEnv").ToString.Trim) Then
                                Me.SetWaitFormCaption(String.Format("Comprobante {0} de {1}, en transacción...", index + 1, Me._checkMarksSelection.SelectedCount))
                                Me.SetWaitFormDescription("Ingresando Registro eFacturas de Guardata")
                                Dim result = guardata.StartImportation(TryCast(Me._checkMarksSelection.GetSelectedRow(index), DataRowView).Item("GCValidaNETEnv"), Me._ebookConnectionString, Me, "ValidaNET", imported)
                                ' A non-empty result is read as a Hashtable of UUID to message.
                                ' Each entry adds the UUID on one line, then the message followed
                                ' by a blank line, to _logBuffer.
                                If result IsNot Nothing AndAlso result.Keys.Count > 0 Then
                                    Dim hTable = CType(result, Hashtable)

                                    Dim uuid As String
                                    For Each uuid In hTable.Keys
                                        Me._logBuffer.AppendLine(String.Format("{0}", uuid))
                                        Me._logBuffer.AppendLine(hTable.Item(uuid) & vbCrLf)
                                    Next
                                Else
                                    ' An empty or Nothing result flags the row with
                                    ' GCDeleteEFactura = 1, the value that the GCDeleteEFactura=0
                                    ' filters in this file exclude.
                                    TryCast(Me._checkMarksSelection.GetSelectedRow(index), DataRowView).Item("GCDeleteEFactura") = 1
                                    ' DoEvents lets the form repaint the wait form while the loop
                                    ' keeps running on the UI thread.
                                    Application.DoEvents()
                                End If
                            End If
                        Next
                        ' If any message was collected, it replaces the summary; the summary with
                        ' the imported count appears only when the buffer is empty.
                        If Not String.IsNullOrEmpty(_logBuffer.ToString()) Then
                            MessageBox.Show(_logBuffer.ToString(), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show(String.Format("¡Transacción Finalizada...{0} documentos enviados al repositorio!", imported), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                Else
                    Throw New Exception("No existe elección de empresa para enviar documento PDF al repositorio")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs after success, a "No" answer, an early return or an error, so the selection is
            ' always reset and any open wait form is closed.
            Me._checkMarksSelection.ClearSelection()
            If Me.IsSplashFormVisible Then Me.CloseWaitForm()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the permission array, where index 0 controls both Kardex items and RibbonPageGroup1,
    ''' index 1 enables RepositoryItemTextEdit1, and index 2 controls RibbonPageGroup4. The array
    ''' therefore needs at least three entries. A Nothing array leaves every control unchanged, and
    ''' errors are shown with a "Validación de Permisos" prefix.
    ''' </summary>
    Private Sub ApplyUserPermissions()
        Try
            Dim bll As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_PermissionBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_PermissionBAL

            _permissions = bll.GetUserPermissionsOverValidaNET
            If _permissions IsNot Nothing Then
                Me.KardexCartas1.Visible = _permissions(0)
                Me.RibbonPageGroup1.Visibility = IIf(_permissions(0), BarItemVisibility.Always, BarItemVisibility.Never)
                Me.RibbonPageGroup4.Visibility = IIf(_permissions(2), BarItemVisibility.Always, BarItemVisibility.Never)
                Me.KardexReferencias1.Visible = _permissions(0)
                Me.RepositoryItemTextEdit1.Enabled = _permissions(1)
                Me.ItemCheckEdit1.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Validación de Permisos : {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Applies settings only when the loaded configuration has an Id above zero. _guardataProjectId
    ''' and BarButtonItem2 change only when the project id is positive and are never reset here,
    ''' while the Digitalizador button's visibility always follows IsDigitalizadorValidaNET.
    ''' </summary>
    Private Sub ApplyGeneralConfiguration()
        Dim gObject As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo

        Try
            Dim ConveyorBL As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL

            gObject = ConveyorBL.LoadGeneralConfiguracion()
            If gObject IsNot Nothing Then
                If gObject.Id > 0 Then
                    If gObject.IdGuardataProject > 0 Then
                        _guardataProjectId = gObject.IdGuardataProject
                        Me.BarButtonItem2.Visible = True

                    End If
                    If gObject.IsDigitalizadorValidaNET Then
                        Me.BarButtonDigitalizador.Visibility = BarItemVisibility.Always
                    Else
                        Me.BarButtonDigitalizador.Visibility = BarItemVisibility.Never
                    End If


                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Informacion General : {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when SAT returns an acuse whose Estado is not "CANCELADO". A Nothing acuse
    ''' returns False, the same as a cancelled one, and so does an exception, after a notice shows
    ''' its message.
    ''' </summary>
    Public Function IsActiveInSat(ByVal comprobante As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo) As Boolean
        Dim s = False
        Try
            Dim r As ConsultaCFDIServiceClient = New ConsultaCFDIServiceClient
            ' Using disposes the client when the block ends, including when Consulta throws.
            Using r

                ' The query escapes only "&" in the issuer and receiver RFCs, because a raw "&" would split the
                ' parameter. Total is padded to 10 integer digits and 6 decimals, so 1234.5
                ' becomes "0000001234.500000".
                Dim parameters As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", comprobante.EmisorRFC.Replace("&", "%26"), comprobante.ReceptorRfc.Replace("&", "%26"), Convert.ToDecimal(comprobante.Total).ToString("0000000000.000000"), comprobante.UUID.ToString.Trim)
                Dim acuse As Acuse = r.Consulta(parameters)

                If acuse IsNot Nothing Then
                    ' Trim and ToUpper let values such as " cancelado " also count as cancelled.
                    If acuse.Estado.Trim.ToUpper = "CANCELADO" Then
                        s = False
                    Else
                        s = True
                    End If
                End If

            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
        Return s
    End Function
End Class
