Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Partial Public NotInheritable Class CfdiRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Sub ApplyGuardataVisibility()

        Try

            Dim config As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion

            If Not config Is Nothing Then

                If config.Id > 0 Then

                    If config.IdGuardataProject > 0 Then

                        Me._guardataProjectId = config.IdGuardataProject
                        Me.GuardataItem.Visible = True

                    End If

                    If config.IsDigitalizadorValidaNET = True Then
                        Me.DigitalizadorButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    Else
                        Me.DigitalizadorButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    End If


                End If

            End If

        Catch ex As System.Exception
            MessageBox.Show(String.Format(StringResources.GetString(-254461496), ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Consulta del estatus ante el SAT
    ''' </summary>
    ''' <param name="comprobante">Entidad del CFD</param>
    ''' <returns>Estatus del CFD ante el SAT</returns>
    Public Function IsCfdiActive(ByVal comprobante As CLS_ComprobanteInfo) As Boolean
        Dim acuse As ConsultaCFDI.Acuse
        Dim isActive As Boolean = False

        Try

            Using consultaServiceProxy As New ConsultaCFDI.ConsultaCFDIServiceClient

                Dim invoice = String.Format(StringResources.GetString(-254461507),
                                        CallByName(comprobante.EmisorRFC, StringResources.GetString(-254461542), CallType.Get, StringResources.GetString(-254461588), StringResources.GetString(-254461596)),
                                        comprobante.ReceptorRfc,
                                        CDec(comprobante.Total).ToString(StringResources.GetString(-254461576)),
                                        comprobante.UUID.ToString().Trim())

                acuse = consultaServiceProxy.Consulta(invoice)

                If Not acuse Is Nothing Then
                    If Not acuse.Estado.Trim.ToUpper = StringResources.GetString(-254462738) Then

                        isActive = True

                    Else

                        isActive = False

                    End If
                End If

            End Using

        Catch ex As Exception

            MessageBox.Show(ex.Message, StringResources.GetString(-254464088), MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

        Return isActive

    End Function

    Public Function SyncComprobanteWithGuardata(ByVal comprobante As CLS_ComprobanteInfo) As Integer

        Me._isReady = False
        Me._isBusy = False

        Dim maestra As CLS_gMaestraInfo
        Dim projectInfo As CLS_ProjectInfo

        Dim contabilidad As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

        If Not contabilidad Is Nothing Then

            If contabilidad.IdGuardataProject > 0 Then

                If contabilidad.IsAutomaticSending2Guardata Then

                    Dim licensing As CLS_LicenseServiceProxy = New CLS_LicenseServiceProxy
                    licensing.LicenseServiceActive()

                    Dim proySys As CLS_Project = New CLS_Project()

                    projectInfo = proySys.GetProjectFromSys(contabilidad.IdGuardataProject)

                    If projectInfo Is Nothing Then
                        projectInfo = licensing.GetProject(contabilidad.IdGuardataProject)
                    End If
                    If projectInfo Is Nothing Then Return 0

                    Dim connModel = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase)
                    Dim boGuardata As Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore = New Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore
                    Dim boGuardataLocal As eFacturasWinForms.CLS_Interface2Guardata = New eFacturasWinForms.CLS_Interface2Guardata

                    Dim val As Integer = 0

                    Try

                        Dim maestraBal As CLS_gMaestraBAL = New CLS_gMaestraBAL
                        maestra = New CLS_gMaestraInfo
                        maestra = maestraBal.GetEntityObjectsByUUID(comprobante.UUID, connModel)

                        If Not maestra Is Nothing AndAlso maestra.ID > 0 Then

                            If comprobante.IsCancelled Then

                                maestra.Cancelado = True
                                maestra.Informacion = StringResources.GetString(-254456029)

                                maestraBal.Save(maestra, Nothing, Nothing, connModel)

                                'Guardar en bitácora
                                Business.CLS_BitacoraBAL.PushBitacora(StringResources.GetString(-254456013), String.Format(StringResources.GetString(-254456062), maestra.Serie, maestra.Folio), String.Empty, 0, StringResources.GetString(-254456047), maestra.Origen, String.Empty)

                                Me._isReady = True

                            Else

                                maestra.Cancelado = False
                                maestra.Informacion = StringResources.GetString(-254461617)

                                maestraBal.Save(maestra, Nothing, Nothing, connModel)

                                'Guardar en bitácora
                                Business.CLS_BitacoraBAL.PushBitacora(StringResources.GetString(-254461609), String.Format(StringResources.GetString(-254456062), maestra.Serie, maestra.Folio), String.Empty, 0, StringResources.GetString(-254464037), maestra.Origen, String.Empty)

                                Me._isReady = False

                            End If

                        Else

                            If comprobante.IsCancelled Then

                                boGuardataLocal.StartCancelacion(comprobante.UUID, connModel, Me.WaitProgressPanel, StringResources.GetString(-254455957), val)
                                Me._isReady = True

                            Else

                                boGuardataLocal.StartImportation(comprobante.UUID, connModel, Me.WaitProgressPanel, StringResources.GetString(-254455957), val)
                                Me._isReady = False

                            End If

                        End If

                        Me._isBusy = True

                    Catch ex As Exception

                        MessageBox.Show(ex.Message, StringResources.GetString(-254464088), MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End Try


                End If

            End If

        End If

    End Function

    Private Sub CenterProgressPanel(sender As Object, e As EventArgs) Handles Me.Resize
        Me.WaitProgressPanel.Left = System.Math.Truncate(Me.Size.Width / 2) - System.Math.Truncate(Me.WaitProgressPanel.Size.Width / 2)
        Me.WaitProgressPanel.Top = System.Math.Truncate(Me.Size.Height / 2) - System.Math.Truncate(Me.WaitProgressPanel.Size.Height / 2)
    End Sub


    Private Sub AttachPdfToComprobante(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        Try

            If Me._checkMarksSelection.SelectedCount = 0 Then
                MessageBox.Show(StringResources.GetString(-254461664), StringResources.GetString(-254450893))
                Exit Sub
            End If

            If Me._checkMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format(StringResources.GetString(-254461706), StringResources.GetString(-254449836)), StringResources.GetString(-254450893), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me._checkMarksSelection.ClearSelection()
                Exit Sub
            End If

            Dim UUID As String = TryCast(Me._checkMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item(StringResources.GetString(-254456966)).ToString

            If Not String.IsNullOrEmpty(UUID) Then

                Dim OFD As New System.Windows.Forms.OpenFileDialog

                With OFD
                    .Filter = StringResources.GetString(-254461876)
                    .Multiselect = False
                    .Title = StringResources.GetString(-254461908)

                    .ShowDialog()

                    If Not String.IsNullOrEmpty(.FileName) Then

                        Dim bo As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                        Dim qrText As String = bo.ExtraerQRDeImagenesDePDF(OFD.FileName)

                        If qrText.Contains(UUID) = True Then

                            Dim serieNoCertificadaInfo = New CLS_SerieInfo
                            Dim seriesBAL As New CLS_SerieBAL() With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK}
                            Dim serieInfo As CLS_SerieInfo = seriesBAL.GetSeriesBySerie(StringResources.GetString(-254451368), LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)

                            If Not serieInfo Is Nothing Then

                                If serieInfo.Id > 0 Then

                                    Dim ComprobanteBL As New CLS_ComprobanteBAL
                                    Dim ComprobanteInfoNew As New CLS_ComprobanteInfo
                                    Dim idComproSys As Integer = TryCast(Me._checkMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item(StringResources.GetString(-254447103))
                                    Dim bookIdSys As Integer = TryCast(Me._checkMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item(StringResources.GetString(-254454039))

                                    Dim estatusCancelado = TryCast(Me._checkMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item(StringResources.GetString(-254454431)).ToString()
                                    ComprobanteInfoNew.Id = idComproSys
                                    ComprobanteInfoNew.ComprobanteBookId = bookIdSys
                                    ComprobanteInfoNew = ComprobanteBL.GetComprobante(ComprobanteInfoNew)

                                    Dim OperacionBo As New CLS_OperacionBAL

                                    Dim OperacionInfo As New CLS_OperacionInfo

                                    OperacionInfo = OperacionBo.GetOperacionByComprobante(serieInfo, ComprobanteInfoNew.OperationBookId, ComprobanteInfoNew.OperationId)


                                    Dim adjuntar = True
                                    If Not String.IsNullOrEmpty(OperacionInfo.PDFFile) Then
                                        If System.Windows.Forms.MessageBox.Show(StringResources.GetString(-254461946), StringResources.GetString(-254450424), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                                            adjuntar = False
                                        End If
                                    End If

                                    If Not OperacionInfo Is Nothing AndAlso OperacionInfo.Id > 0 AndAlso Not ComprobanteInfoNew Is Nothing AndAlso ComprobanteInfoNew.Id > 0 Then
                                        If adjuntar Then
                                            ' Anexar el archivo a la grabación del PDF y Documental
                                            OperacionInfo.PDFFile = OFD.FileName
                                            ComprobanteInfoNew.PDFFile = OFD.FileName

                                            ComprobanteBL.Save(ComprobanteInfoNew, StringResources.GetString(-254451334))

                                            OperacionBo.SavePDFFile(OperacionInfo)

                                            ' Cargar el PDF a la batería documental...

                                            Dim bofau = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL() With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK}

                                            bofau.UploadFile(OperacionInfo.BookId, StringResources.GetString(-254451416), OperacionInfo.Id, StringResources.GetString(-254451424), LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, OFD.FileName)

                                            ' Terminar
                                            MessageBox.Show(StringResources.GetString(-254460966) & OFD.FileName & StringResources.GetString(-254461016), StringResources.GetString(-254450494), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Me._checkMarksSelection.ClearSelection()
                                        End If
                                    End If

                                End If
                            End If
                        Else
                            MsgBox(StringResources.GetString(-254461082) & UUID)
                        End If

                        OFD.FileName = String.Empty

                    End If

                End With

            End If

        Catch ex As System.Exception
            MessageBox.Show(StringResources.GetString(-254461135) & ex.Message, StringResources.GetString(-254461187), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    Private Sub ShadeRowsByFlag(sender As System.Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs)
        Dim grid As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If e.RowHandle >= 0 Then
            If CBool(grid.GetRowCellValue(e.RowHandle, grid.Columns(StringResources.GetString(-254453708)))) = True Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub SendComprobanteReports(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        Try

            Dim imp As BusinessLayer.Interfaces.CLS_ImportCFDBAL = New BusinessLayer.Interfaces.CLS_ImportCFDBAL

            Dim ii As Integer = 0
            Dim stiraID As Integer = 0
            Dim TST As String = String.Empty

            If Me._checkMarksSelection.SelectedCount = 0 Then
                MessageBox.Show(StringResources.GetString(-254461199), StringResources.GetString(-254450893))
                Exit Sub
            End If

            For index As Integer = 0 To Me._checkMarksSelection.SelectedCount - 1

                If Not IsDBNull(CType(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254456966))) Then

                    TST = TryCast(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254456966)).ToString
                    Dim dtnotificacion As DataTable = BusinessLayer.Interfaces.CLS_ImportCFDBAL.GetImportCFDXMLTableByUUID(TST)

                    If dtnotificacion.Rows.Count < 1 Then
                        stiraID += 1
                        Continue For
                    End If

                    Dim rows As DataRow() = dtnotificacion.Select(String.Format(StringResources.GetString(-254461276), TST), String.Empty, DataViewRowState.CurrentRows)

                    Dim bofir As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                    Dim companyInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = bofir.GetCompaniaInfo()
                    Dim esBo As LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                    Dim configEstuder As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = esBo.GetConfig()
                    Dim supplierBO As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL

                    Dim Supplier As String = TryCast(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254456884)).ToString
                    Dim SerieSupplier As String = TryCast(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254454644)).ToString
                    Dim serie As String = TryCast(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254454431)).ToString
                    Dim folio As String = TryCast(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254451182)).ToString
                    Dim bo As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate
                    Dim emailTemplate As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = bo.GetEmailTemplate(StringResources.GetString(-254461312))

                    If Not String.IsNullOrEmpty(Supplier) Then

                        Dim email As String = TryCast(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254454397)).ToString
                        ' Verificar que sí exista correo para envío
                        If Not emailTemplate Is Nothing Then

                            If emailTemplate.Id > 0 Then

                                If Not String.IsNullOrEmpty(email) Then

                                    Dim arrcorreos() As String = Split(email, StringResources.GetString(-254461338))
                                    Dim lscorreos As New List(Of String)

                                    If Not arrcorreos Is Nothing Then
                                        If arrcorreos.Length > 0 Then

                                            For Each cota As String In arrcorreos
                                                lscorreos.Add(cota)
                                            Next

                                            Dim suBO As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUserSupplier = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUserSupplier

                                            Dim contactSupplier As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                                            If Not String.IsNullOrEmpty(If(IsDBNull(TryCast(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254454549))) = True, String.Empty, TryCast(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254454549)))) Then
                                                contactSupplier = suBO.GetContactInfoByClaveSupplier(CType(TryCast(Me._checkMarksSelection.GetSelectedRow(index), System.Data.DataRowView).Item(StringResources.GetString(-254454549)).ToString.Trim, Integer))
                                            Else
                                                contactSupplier = Nothing
                                            End If

                                            emailTemplate.Body = emailTemplate.Body.Replace(StringResources.GetString(-254461314), imp.CreateHTMLResultBody(rows)).Replace(StringResources.GetString(-254461367), companyInfo.RazonSocial)
                                            emailTemplate.Body = emailTemplate.Body.Replace(StringResources.GetString(-254461356), Supplier)
                                            emailTemplate.Body = emailTemplate.Body.Replace(StringResources.GetString(-254461407), SerieSupplier)
                                            emailTemplate.Body = emailTemplate.Body.Replace(StringResources.GetString(-254461434), folio)
                                            emailTemplate.Body = emailTemplate.Body.Replace(StringResources.GetString(-254461423), serie)
                                            emailTemplate.Subject = emailTemplate.Subject.Replace(StringResources.GetString(-254461434), folio)
                                            emailTemplate.Subject = emailTemplate.Subject.Replace(StringResources.GetString(-254461423), serie)

                                            If Not IsNothing(contactSupplier) Then
                                                emailTemplate.Body = emailTemplate.Body.Replace(StringResources.GetString(-254460419), contactSupplier.UserName)
                                                emailTemplate.Body = emailTemplate.Body.Replace(StringResources.GetString(-254460469), contactSupplier.Password)
                                            Else
                                                emailTemplate.Body = emailTemplate.Body.Replace(StringResources.GetString(-254460419), String.Empty)
                                                emailTemplate.Body = emailTemplate.Body.Replace(StringResources.GetString(-254460469), String.Empty)
                                            End If

                                            Dim attachFiles As New List(Of String)

                                            Try

                                                ' Comprobar si existe un reporte amarrado...
                                                Dim lreporte As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL()
                                                Dim lconfen As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = lreporte.GetReport(StringResources.GetString(-254460455))
                                                Dim lparams As Hashtable = New Hashtable()

                                                lparams.Add(StringResources.GetString(-254460512), Supplier)
                                                lparams.Add(StringResources.GetString(-254460529), TST)

                                                Dim ldpdfs As String = String.Format(StringResources.GetString(-254460541), Application.StartupPath)

                                                If Not System.IO.Directory.Exists(ldpdfs) Then
                                                    System.IO.Directory.CreateDirectory(ldpdfs)
                                                End If

                                                Dim lrf As String = lreporte.GetRPTFilePath(ldpdfs, lconfen.Id)
                                                Dim lrfpdf As String = String.Format(StringResources.GetString(-254460523), TST)
                                                Dim lfnpdf As String = String.Format(StringResources.GetString(-254460553), ldpdfs, lrfpdf)

                                                Using lrpt As CrystalDecisions.CrystalReports.Engine.ReportDocument = LORVAVEX.MINETRA.WinForms.eBook.CLS_Report.LoadRPT(lrf, lparams, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                                                    lrpt.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, lfnpdf)
                                                End Using

                                                attachFiles.Add(lfnpdf)

                                            Catch
                                                ' no pasa nada
                                            End Try

                                            Dim emConfig As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = configEstuder

                                            If attachFiles.Count > 0 Then
                                                LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(emConfig.SmtpServer, emConfig.SmtpPort, emConfig.SmtpLogin, emConfig.SmtpPass, emConfig.SmtpLogin, String.Format(StringResources.GetString(-254460599), companyInfo.NombreComercial), lscorreos, emailTemplate.Subject, emailTemplate.Body, False, True, attachFiles, emConfig.SmtpSSL)
                                            Else
                                                LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(emConfig.SmtpServer, emConfig.SmtpPort, emConfig.SmtpLogin, emConfig.SmtpPass, emConfig.SmtpLogin, String.Format(StringResources.GetString(-254460599), companyInfo.NombreComercial), lscorreos, emailTemplate.Subject, emailTemplate.Body, False, True, Nothing, emConfig.SmtpSSL)
                                            End If

                                            emConfig = Nothing

                                            ' Eliminar los archivos que se hayan cargado
                                            Try
                                                For Each att As String In attachFiles
                                                    System.IO.File.Delete(att)
                                                Next
                                            Catch
                                                ' Si no se pudo borrar, ni sirvió para nada, no se borró
                                            End Try

                                            ii += 1

                                        End If
                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            Next

            If Not String.IsNullOrEmpty(TST) Then

                Dim bandera As Integer = ii
                Dim sti As String = String.Empty

                If stiraID > 0 Then

                    sti = String.Format(StringResources.GetString(-254460634), stiraID)

                End If

                If bandera > 0 Then
                    MessageBox.Show(String.Format(StringResources.GetString(-254460641), bandera, sti), StringResources.GetString(-254450494), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(StringResources.GetString(-254460730))
                End If


            End If
        Catch

        End Try

    End Sub

#Region " Check Marks control "


#End Region

    Private Sub OnFormLoadNoop(sender As Object, e As System.EventArgs) Handles MyBase.Load

    End Sub



End Class
