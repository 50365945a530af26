' Holds the form's ribbon actions that send selected invoice rows to a remote digitizer database,
' plus the start-up code that decides which ribbon buttons show. ApplyGuardataConfiguration sets
' _guardataProjectId, and OnImportSelectedClick does nothing until that id is above zero. The
' import resolves the project through the license service proxy, builds _connectionString and
' fills any blank EFACTURASKEY through VerificaUUID. It then calls StartImportation for each row,
' collecting returned messages in _messageBuilder or marking the row migrated.
' SyncInvoiceWithGuardata pushes one comprobante's cancelled or active state and reports the
' outcome through _isLoaded and _isBusy.
Imports System.Text

Imports DevExpress.XtraBars

Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Imports LORVAVEX.EVRERA.Classes

Partial Public NotInheritable Class CfdListForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Starts the program at url with the current global user's login, password and authKey joined
    ''' by colons after -DIRECTLOGIN; any failure, including a missing file, is swallowed and
    ''' reported as one message that shows the url.
    ''' </summary>
    Public Sub LaunchExternalProcess(ByVal url As String, ByVal authKey As String)
        Dim sPath As String

        Dim p As New Process
        Try
            sPath = url

            ' Keeps the folder part up to and including the last backslash, so "C:\apps\ebook.exe"
            ' gives InStrRev 8 and "C:\apps\"; with no backslash InStrRev is 0 and the working
            ' directory becomes empty.
            sPath = sPath.Substring(0, InStrRev(sPath, "\"))

            Dim si = New ProcessStartInfo(url)
            si.WorkingDirectory = sPath
            si.Arguments = String.Format("-DIRECTLOGIN:{0}:{1}:{2}", [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password, authKey).Trim()

            p.StartInfo = si
            p.Start()
        Catch
            MessageBox.Show("No es posible encontrar el modulo eBook" & vbCrLf & url, CAPTION_MENSAJE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Returns silently when the grid is dirty, nothing is selected or no project id is set, yet
    ''' the Finally block still clears the selection.
    ''' </summary>
    Private Sub OnImportSelectedClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        Try
            If _isDirty = True Then
                Return
            End If

            If _invoiceSelection IsNot Nothing Then
                If _invoiceSelection.SelectedCount > 0 AndAlso _guardataProjectId > 0 Then

                    Dim [Interface] As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                    ' LicenseServiceActive is called on the proxy before GetProject is asked for
                    ' the project.
                    [Interface].LicenseServiceActive()

                    Dim digitalizadorClient = [Interface].GetProject(_guardataProjectId)

                    Dim Interface2Guardata As New eFacturasWinForms.CLS_Interface2Guardata

                    ' A missing project or one with Id zero or less throws below, and the outer
                    ' Catch turns that into a message box.
                    If digitalizadorClient IsNot Nothing AndAlso digitalizadorClient.Id > 0 Then
                        ' Stored in the field so every StartImportation call in the loop uses the
                        ' same target database.
                        _connectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(digitalizadorClient.EbookServer, digitalizadorClient.EbookUser, digitalizadorClient.EbookPassword, digitalizadorClient.EbookDatabase)

                        ' Answering No ends the method with no message; the selection is still
                        ' cleared in Finally.
                        Dim resp As Windows.Forms.DialogResult = MessageBox.Show(String.Format("Esta seguro de querer migrar {0} elementos al Digitalizador?", _invoiceSelection.SelectedCount), LORVAVEX.MINETRA.WinForms.Common.CMessageTitle32.NombreMinetra, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                        If (resp = Windows.Forms.DialogResult.Yes) Then
                            ' Passed into every StartImportation call; the final success message
                            ' reports whatever count it then holds.
                            Dim RowCount As Integer = 0
                            SplashScreenManager1.ShowWaitForm()

                            ' A fresh builder per run keeps messages from an earlier click out of
                            ' this run's report.
                            _messageBuilder = New StringBuilder()

                            For I = 0 To _invoiceSelection.SelectedCount - 1
                                ' Rows with a blank EFACTURASKEY get one by loading the
                                ' comprobante and checking its trimmed XML; the result is written
                                ' back so the check below sees it.
                                If String.IsNullOrEmpty(TryCast(_invoiceSelection.GetSelectedRow(I), DataRowView)(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Constantes.EFACTURASKEY).ToString.Trim) Then

                                    Dim Id = CInt(TryCast(_invoiceSelection.GetSelectedRow(I), DataRowView)(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Constantes.IDPROJECTID))
                                    Dim IdBookProject = CInt(TryCast(_invoiceSelection.GetSelectedRow(I), DataRowView)(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Constantes.BOOKID))
                                    Dim FolioSeries As String = TryCast(_invoiceSelection.GetSelectedRow(I), DataRowView)(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Constantes.INDICE2).ToString()

                                    Dim ComprobanteInfo As CLS_ComprobanteInfo = New CLS_ComprobanteInfo
                                    Dim ComprobanteBal As BusinessLayer.CLS_ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL()

                                    ComprobanteInfo.Id = Id
                                    ComprobanteInfo.ComprobanteBookId = IdBookProject
                                    ComprobanteInfo.FolioSeries = FolioSeries
                                    ' GetComprobante returns the object whose CFDXML is used next,
                                    ' replacing the one filled with the three keys.
                                    ComprobanteInfo = ComprobanteBal.GetComprobante(ComprobanteInfo)

                                    Dim ComprobanteUUID = Interface2Guardata.VerificaUUID(Id, ComprobanteInfo.CFDXML.Trim())

                                    TryCast(_invoiceSelection.GetSelectedRow(I), DataRowView)(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Constantes.EFACTURASKEY) = ComprobanteUUID

                                End If

                                ' Rows whose key is still blank after the lookup are skipped and
                                ' produce no message.
                                If Not String.IsNullOrEmpty(TryCast(_invoiceSelection.GetSelectedRow(I), DataRowView)(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Constantes.EFACTURASKEY).ToString.Trim) Then

                                    ' Shows a 1-based position, so with I = 0 and 5 rows selected
                                    ' the caption reads "1 de 5".
                                    SplashScreenManager1.SetWaitFormCaption(String.Format("Enviando elementos de la carga {0} de {1}", I + 1, _invoiceSelection.SelectedCount))
                                    SplashScreenManager1.SetWaitFormDescription("Espere un momento por favor...")

                                    Dim result = Interface2Guardata.StartImportation(CStr(TryCast(_invoiceSelection.GetSelectedRow(I), DataRowView)(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Constantes.EFACTURASKEY)), _connectionString, SplashScreenManager1, BOOK_NAME, RowCount)

                                    ' Any entry in the returned dictionary is reported as a UUID
                                    ' line plus its text and a blank line; only an empty or
                                    ' Nothing result marks the row as migrated.
                                    If result IsNot Nothing AndAlso result.Keys.Count > 0 Then
                                        For Each itm As String In result.Keys
                                            _messageBuilder.AppendLine(String.Format("UUI: {0}", itm))
                                            _messageBuilder.AppendLine(result(itm) & vbCrLf)
                                        Next
                                    Else
                                        ' Setting IDMIGRATED to 1 and refreshing lets the grid
                                        ' show the row as sent right away.
                                        TryCast(_invoiceSelection.GetSelectedRow(I), DataRowView)(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Constantes.IDMIGRATED) = 1
                                        Me.Refresh()
                                    End If
                                End If
                            Next

                            ' When any message was collected it is shown instead of the success
                            ' count, and the return still runs the Finally block.
                            If Not String.IsNullOrEmpty(_messageBuilder.ToString()) Then
                                MessageBox.Show(_messageBuilder.ToString(), CAPTION_MENSAJE, MessageBoxButtons.OK, MessageBoxIcon.Information)

                                Return
                            End If

                            MessageBox.Show(String.Format("{0} elementos fueron exportados al Guardata Pro.", RowCount), CAPTION_MENSAJE, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        Throw New Exception("No es posible establecer conexion con el Digitalizador.")
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, CAPTION_MENSAJE, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs on every path, including errors and a No answer; the wait form is closed only
            ' if it is visible, because it is shown only after Yes.
            _invoiceSelection.ClearSelection()

            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Permissions index 0 drives the training video, account statement import and support check
    ''' buttons, index 1 enables migration and index 2 shows ZIP XML import; a Nothing array leaves
    ''' the buttons as they were.
    ''' </summary>
    Private Sub ApplyUserPermissions()
        Try
            Dim Interfaz_Permission As New BusinessLayer.CLS_PermissionBAL()

            Permissions = Interfaz_Permission.GetUserPermissionsOverValidaNET()

            If Permissions IsNot Nothing Then
                Me.btnVideoCapacitacion.Visible = Permissions(0)
                btnImportarEstadoCuenta.Visibility = IIf(Permissions(0), BarItemVisibility.Always, BarItemVisibility.Never)

                Me.btnImportZipXML.Visibility = IIf(Permissions(2), BarItemVisibility.Always, BarItemVisibility.Never)
                bbtnSupportCheckForComprobantes.Visible = Permissions(0)

                Me.btnMigrarDigitalizador.Enabled = Permissions(1)

            End If
        Catch ex As Exception
            Dim XEX = ex

            ' Errors are shown with only their text and no caption, and loading continues.
            MessageBox.Show(String.Format("{0}" & vbCrLf, XEX.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Reads the general configuration only when its Id is above zero; _guardataProjectId and the
    ''' ribbon group change only for a positive project id, so otherwise the field keeps its earlier
    ''' value.
    ''' </summary>
    Private Sub ApplyGuardataConfiguration()
        Try

            Dim GeneralConfigBAL As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL = New BusinessLayer.CLS_GeneralConfigBAL()
            Dim dConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()

            If dConfig IsNot Nothing Then
                If (dConfig.Id > 0) Then
                    If dConfig.IdGuardataProject > 0 Then
                        _guardataProjectId = dConfig.IdGuardataProject

                        rpgDigitalizador.Visible = True
                    End If

                    ' Export button visibility follows IsDigitalizadorValidaNET whenever a valid
                    ' configuration row exists.
                    If dConfig.IsDigitalizadorValidaNET Then
                        btnExportarGuardata.Visibility = BarItemVisibility.Always
                    Else
                        btnExportarGuardata.Visibility = BarItemVisibility.Never
                    End If
                End If
            End If
        Catch ex As Exception
            Dim XEX = ex

            MessageBox.Show(String.Format("{0}" & vbCrLf, XEX.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Builds a query from issuer RFC, receiver RFC, the total as a decimal and the trimmed UUID,
    ''' then asks the ConsultaCFDI service for the acuse; any exception is shown and false is
    ''' returned.
    ''' </summary>
    Public Function IsCfdiCancelledAtSat(ByVal comprobante As CLS_ComprobanteInfo) As Boolean
        Dim isCancelled As Boolean = False
        Try
            Dim client As New ConsultaCFDI.ConsultaCFDIServiceClient()
            Try
                Dim expression As String = String.Format("", comprobante.EmisorRFC.Replace("", ""), comprobante.ReceptorRfc, Convert.ToDecimal(comprobante.Total).ToString(""), comprobante.UUID.ToString().Trim())

                Dim acuse As ConsultaCFDI.Acuse = client.Consulta(expression)

                If acuse IsNot Nothing Then
                    ' A status that, trimmed and upper-cased, differs from the compared value
                    ' counts as cancelled; a Nothing acuse leaves the result false.
                    If acuse.Estado.Trim().ToUpper() = "" Then
                        isCancelled = False
                    Else
                        isCancelled = True
                    End If
                End If
            Finally
                ' The client is disposed in the inner Finally, so it is released even when
                ' Consulta throws.
                DirectCast(client, IDisposable).Dispose()
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        Return isCancelled
    End Function

    ''' <summary>
    ''' Always returns 0; the real outcome is in _isLoaded (the invoice ended up cancelled) and
    ''' _isBusy (the sync finished without a caught error), both reset first.
    ''' </summary>
    Public Function SyncInvoiceWithGuardata(ByVal comprobante As CLS_ComprobanteInfo) As Integer
        _isLoaded = False
        _isBusy = False

        Dim GeneralConfigBAL As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL = New BusinessLayer.CLS_GeneralConfigBAL()
        Dim dConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()

        If dConfig IsNot Nothing Then
            ' Acts only when a project is configured and automatic sending is on; otherwise both
            ' flags stay False.
            If dConfig.IdGuardataProject > 0 AndAlso dConfig.IsAutomaticSending2Guardata Then
                Dim [Interface] As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                [Interface].LicenseServiceActive()

                Dim digitalizadorClient = [Interface].GetProject(dConfig.IdGuardataProject)
                ' With no project found, the method returns before any remote work and both flags
                ' remain False.
                If digitalizadorClient Is Nothing Then Return 0
                Dim digitalizadorConString As String = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(digitalizadorClient.EbookServer, digitalizadorClient.EbookUser, digitalizadorClient.EbookPassword, digitalizadorClient.EbookDatabase)

                Dim Interface2GuardataCore As New CLS_IoXMLBAL.CLS_Interface2GuardataCore()
                Dim Interface2Guardata As New eFacturasWinForms.CLS_Interface2Guardata

                Dim RowCount As Integer = 0
                Try
                    Dim MaestraBal As New CLS_gMaestraBAL()
                    Dim MaestraInfo As Entity.CLS_gMaestraInfo = New Entity.CLS_gMaestraInfo()

                    MaestraInfo = MaestraBal.GetEntityObjectsByUUID(comprobante.UUID, digitalizadorConString)

                    ' An existing master record is updated in place with the comprobante's
                    ' cancelled state and logged, and _isLoaded mirrors that state.
                    If MaestraInfo IsNot Nothing AndAlso MaestraInfo.ID > 0 Then
                        If comprobante.IsCancelled Then
                            MaestraInfo.Cancelado = True
                            MaestraInfo.Informacion = ""
                            MaestraBal.Save(MaestraInfo, Nothing, Nothing, digitalizadorConString)
                            CLS_BitacoraBAL.PushBitacora("", String.Format("", MaestraInfo.Serie, MaestraInfo.Folio), String.Empty, 0, "", MaestraInfo.Origen, String.Empty)

                            _isLoaded = True
                        Else
                            MaestraInfo.Cancelado = False
                            MaestraInfo.Informacion = ""
                            MaestraBal.Save(MaestraInfo, Nothing, Nothing, digitalizadorConString)
                            CLS_BitacoraBAL.PushBitacora("", String.Format("", MaestraInfo.Serie, MaestraInfo.Folio), String.Empty, 0, "", MaestraInfo.Origen, String.Empty)

                            _isLoaded = False
                        End If
                    ElseIf comprobante.IsCancelled Then
                        Interface2Guardata.StartCancelacion(comprobante.UUID, digitalizadorConString, SplashScreenManager1, BOOK_NAME, RowCount)

                        _isLoaded = True
                    Else
                        Interface2Guardata.StartImportation(comprobante.UUID, digitalizadorConString, SplashScreenManager1, BOOK_NAME, RowCount)

                        _isLoaded = False
                    End If

                    ' Reached only when no exception occurred, so a caught error leaves _isBusy
                    ' False.
                    _isBusy = True
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
        End If

        Return 0
    End Function

End Class
