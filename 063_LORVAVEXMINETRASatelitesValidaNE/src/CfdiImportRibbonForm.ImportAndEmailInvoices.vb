Imports System.IO
Imports CrystalDecisions.Shared
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Partial Public NotInheritable Class CfdiImportRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Function SyncInvoice(ByVal argument As CLS_ComprobanteInfo) As Integer
        'Se verifica que se cuente con la configuracion para la sincronizacion de XMLs
        _guardataCancelled = False
        _importSucceeded = False
        Dim GeneralConfigInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        If Not GeneralConfigInfo Is Nothing Then
            If GeneralConfigInfo.IdGuardataProject > 0 AndAlso GeneralConfigInfo.IsAutomaticSending2Guardata Then
                Dim Srv As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                Srv.LicenseServiceActive() 'se verifica que el servicio este disponible

                'Se optiene la configuracion del proyecto
                Dim ProjectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(GeneralConfigInfo.IdGuardataProject)

                'Se reviza si se logró obtener la info del proyecto desde la Company
                If ProjectInfo Is Nothing Then ProjectInfo = Srv.GetProject(GeneralConfigInfo.IdGuardataProject) 'Sino se obtiene o la info del proyecto pues se consulta al servidor
                If ProjectInfo Is Nothing Then Return 0

                'Se establece la cadena de conexión
                Dim CnString As String = SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)

                Dim ImportCFD As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore =
                    New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore()

                Dim eFacturasWinInterface2Guardata As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Interface2Guardata = New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Interface2Guardata()

                Dim reporProgress As Integer = 0

                Try
                    Dim GMaestraBal As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL()
                    Dim GMaestaInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo()
                    GMaestaInfo = GMaestraBal.GetEntityObjectsByUUID(argument.UUID, CnString)

                    If Not GMaestaInfo Is Nothing AndAlso GMaestaInfo.ID > 0 Then

                        If argument.IsCancelled Then
                            'CANCELAR LA FACTURA
                            GMaestaInfo.Cancelado = True
                            GMaestaInfo.Informacion = "CANCELADO DESDE EL SAT"

                            GMaestraBal.Save(GMaestaInfo, Nothing, Nothing, CnString)
                            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL.PushBitacora("CANCELACION FACTURA", String.Format("Se ha cancelado el comprobante serie: {0} folio: {1}", GMaestaInfo.Serie, GMaestaInfo.Folio), String.Empty, 0, "Se ha cancelado el comprobante por catalogo del SAT.", GMaestaInfo.Origen, String.Empty)

                            _guardataCancelled = True
                        Else
                            'SE DESMARCA LA CANCELADA
                            GMaestaInfo.Cancelado = False
                            GMaestaInfo.Informacion = "NO CANCELADO DESDE EL SAT"

                            GMaestraBal.Save(GMaestaInfo, Nothing, Nothing, CnString)
                            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL.PushBitacora("ACTUALIZACION CFD", String.Format("Se ha cancelado el comprobante serie: {0} folio: {1}", GMaestaInfo.Serie, GMaestaInfo.Folio), String.Empty, 0, "El comprobante ha sido substituido por catalogo del SAT.", GMaestaInfo.Origen, String.Empty)

                            _guardataCancelled = False
                        End If
                    ElseIf argument.IsCancelled Then
                        'OBTERNER EL XML PARA GUARDARLO EN EL GESTOR DOCUMENTAL
                        eFacturasWinInterface2Guardata.StartCancelacion(argument.UUID,
                                       CnString, ShowProgressBar14Export, "TimbreFiscal", reporProgress)
                        _guardataCancelled = True
                    Else
                        eFacturasWinInterface2Guardata.StartImportation(argument.UUID,
                                       CnString, ShowProgressBar14Export, "TimbreFiscal", reporProgress)
                        _guardataCancelled = False
                    End If

                    _importSucceeded = True

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error al sincronizar los archivos de guardata", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If

        End If

    End Function

    Private Sub CenterWaitPanel(sender As Object, e As EventArgs) Handles Me.Resize
        ShowProgressBar14Export.Left = CInt(Fix(Size.Width / 2) - Fix(ShowProgressBar14Export.Size.Width / 2))
        ShowProgressBar14Export.Top = CInt(Fix(Size.Height / 2) - Fix(ShowProgressBar14Export.Size.Height / 2))
    End Sub

    Private Sub AttachPdfToInvoice(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            If _checkMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ningún documento, seleccione sólo un donumento del cual desee cargar el PDF.", "Advertencia")
                Return
            ElseIf _checkMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Seleccione sólo un {0} del cual cargará el archivo PDF.", "documento"), "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _checkMarksSelection.ClearSelection()
                Return
            End If

            Dim mUUID As String = (TryCast(_checkMarksSelection.GetSelectedRow(0), DataRowView))("UUID").ToString ' forzamos a que el resultado sera un string y no un array
            Dim fileName As String = mUUID
            If Not String.IsNullOrEmpty(fileName) Then
                Dim FileXML As OpenFileDialog = New OpenFileDialog()
                FileXML.Filter = "PDF|*.pdf"
                FileXML.Multiselect = False
                FileXML.Title = "Cargar archivo PDF"
                FileXML.ShowDialog()

                ' En caso de Presionar Cancelar
                If String.IsNullOrEmpty(FileXML.FileName) Then Exit Sub

                'Analizamos el PDF si contiene el QR
                Dim fileQR As String = New CLS_ComprobanteBAL().
                    ExtraerQRDeImagenesDePDF(FileXML.FileName)

                If fileQR.Contains(mUUID) Then
                    Dim CfdEFSerieInfo As CLS_SerieInfo = New CLS_SerieInfo()
                    CfdEFSerieInfo = (New CLS_SerieBAL() With {
                        .ConnectionString = [GLOBAL].CONFIG.CONN_STRING_BOOK
                    }).GetSeriesBySerie("CFD", [GLOBAL].CONFIG.CONN_STRING_BOOK)
                    If Not CfdEFSerieInfo Is Nothing Then
                        If CfdEFSerieInfo.ID > 0 Then
                            Dim cfdEfBal As New CLS_ComprobanteBAL()
                            Dim cfd As New CLS_ComprobanteInfo()

                            'Actualizamos los datos PDF correspondientes
                            Dim id As Integer = CInt((TryCast(_checkMarksSelection.GetSelectedRow(0), DataRowView))("IdCFD"))
                            Dim cfdBookId As Integer = CInt((TryCast(_checkMarksSelection.GetSelectedRow(0), DataRowView))("ComprobanteBookId"))

                            Dim cfdFolio As String = (TryCast(_checkMarksSelection.GetSelectedRow(0), DataRowView))("Folio").ToString
                            cfd.Id = id
                            cfd.ComprobanteBookId = cfdBookId
                            cfd = cfdEfBal.GetComprobante(cfd)

                            Dim Operation As CLS_OperacionInfo
                            Dim OperationBal As CLS_OperacionBAL = New CLS_OperacionBAL()
                            Operation = New CLS_OperacionInfo
                            Operation = OperationBal.GetOperacionByComprobante(CfdEFSerieInfo, cfd.OperationBookId, cfd.OperationId)
                            Dim confirmed As Boolean = True
                            If Not Operation Is Nothing AndAlso String.IsNullOrEmpty(Operation.PDFFile) = False Then
                                If MessageBox.Show("Hay un archivo pdf, desea remplazarlo?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                    confirmed = False
                                End If
                            End If
                            If Not Operation Is Nothing _
                                AndAlso Operation.Id > 0 _
                                AndAlso Not cfd Is Nothing _
                                AndAlso cfd.Id > 0 Then

                                If confirmed Then
                                    Operation.PDFFile = FileXML.FileName
                                    cfd.PDFFile = FileXML.FileName
                                    cfdEfBal.Save(cfd, [GLOBAL].MINETRANET_APP_NAME)
                                    OperationBal.SavePDFFile(Operation)
                                    'Guardamos el PDF en el Gestor Documental
                                    Dim attachmentBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL() With {.ConnectionString = [GLOBAL].CONFIG.CONN_STRING_BOOK}
                                    attachmentBal.UploadFile(Operation.BookId, gModuleName, Operation.Id,
                                                             gFileFieldAttachmentCatalog, [GLOBAL].gUsuario.Iniciales, FileXML.FileName)

                                    MessageBox.Show("Se cargó el PDF " & FileXML.FileName & " en el CFD", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    _checkMarksSelection.ClearSelection()
                                End If

                            End If
                        End If
                    End If
                Else
                    MsgBox("El codigo QR del documento (" & mUUID)
                End If
                FileXML.FileName = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error al cargar el PDF." & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub HighlightCancelledRows(sender As Object, e As RowStyleEventArgs)

        Dim View As GridView = sender
        If e.RowHandle >= 0 Then
            Dim category As Boolean = View.GetRowCellValue(e.RowHandle, View.Columns("NoRegistrado"))
            If category Then

                e.Appearance.BackColor = System.Drawing.Color.Salmon
                e.Appearance.BackColor2 = System.Drawing.Color.SeaShell
            End If
        End If

    End Sub

    Private Sub ImportAndEmailInvoices(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            Dim DocumentsCount As Integer
            Dim xmlImportFilePath As String = String.Empty
            Dim CountAviso As Integer

            Dim ImportXMlBal As New CLS_ImportCFDBAL()
            DocumentsCount = 0
            CountAviso = 0
            If _checkMarksSelection.SelectedCount = 0 Then

                MessageBox.Show("No se ha seleccionado ningún registro", "Advertencia")
                Exit Sub
            End If
            Dim Lenght As Integer = _checkMarksSelection.SelectedCount - 1

            For i As Integer = 0 To Lenght

                If Not IsDBNull(CType(_checkMarksSelection.GetSelectedRow(i), DataRowView)("UUID")) Then
                    Dim ifilexml As String = (TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView))("UUID").ToString
                    xmlImportFilePath = ifilexml
                    Dim dtImocumentImport As DataTable = CLS_ImportCFDBAL.GetImportCFDXMLTableByUUID(xmlImportFilePath)
                    If dtImocumentImport.Rows.Count < 1 Then
                        DocumentsCount = DocumentsCount + 1
                    Else
                        Dim DocumentsRow() As DataRow
                        DocumentsRow = dtImocumentImport.Select(String.Format("UUID='{0}'", xmlImportFilePath), String.Empty, DataViewRowState.CurrentRows)
                        Dim Company As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
                        Dim EstuderConfig As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()
                        Dim bal_Suppliers As CLS_SupplierBAL = New CLS_SupplierBAL()
                        Dim emailto As String = (TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView))("Clientes").ToString ' forzamos a que el resultado sera un string y no un array
                        Dim facturasinserie As String = (TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView))("Folio").ToString
                        Dim LegalName As String = (TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView))("Legal").ToString
                        Dim ComercialName As String = (TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView))("Serie").ToString
                        Dim email As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = New CLS_EmailTemplate().GetEmailTemplate("EnvioXMLPadreCliente")

                        If Not String.IsNullOrEmpty(emailto) Then
                            Dim customerToEmails As String = (TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView))("EMail").ToString()

                            If Not email Is Nothing AndAlso email.Id > 0 AndAlso Not String.IsNullOrEmpty(customerToEmails) Then
                                Dim emailArray() As String = Split(customerToEmails, "; ")
                                Dim emailList As List(Of String) = New List(Of String)

                                If Not emailArray Is Nothing AndAlso emailArray.Length > 0 Then
                                    For Each emailItem As String In emailArray
                                        emailList.Add(emailItem)
                                    Next
                                    Dim supplierController As EndUserSupplier = New EndUserSupplier()
                                    Dim contacInfo As CLS_ContactUserInfo = New CLS_ContactUserInfo()

                                    If Not String.IsNullOrEmpty(If(IsDBNull((TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView))("MovimientoDeCaja")), String.Empty, (TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView))("MovimientoDeCaja"))) Then
                                        contacInfo = supplierController.GetContactInfoByClaveSupplier((TryCast(_checkMarksSelection.GetSelectedRow(i), DataRowView))("MovimientoDeCaja").ToString.Trim)
                                    Else
                                        contacInfo = Nothing
                                    End If

                                    email.Body = email.Body.Replace("#cuerpo#", ImportXMlBal.CreateHTMLResultBody(DocumentsRow))
                                    email.Body = email.Body.Replace("#emisor#", Company.RazonSocial)
                                    email.Body = email.Body.Replace("#Cliente#", emailto)
                                    email.Body = email.Body.Replace("#Importacion#", LegalName)
                                    email.Body = email.Body.Replace("#serie#", ComercialName)
                                    email.Body = email.Body.Replace("#folio#", facturasinserie)

                                    email.Subject = email.Subject.Replace("#serie#", ComercialName)
                                    email.Subject = email.Subject.Replace("#folio#", facturasinserie)

                                    If Not IsNothing(contacInfo) Then
                                        email.Body = email.Body.Replace("#USUARIO#", contacInfo.UserName)
                                        email.Body = email.Body.Replace("#PASSWORD#", contacInfo.Password)
                                    Else
                                        email.Body = email.Body.Replace("#USUARIO#", String.Empty)
                                        email.Body = email.Body.Replace("#PASSWORD#", String.Empty)
                                    End If

                                    Dim fileList As List(Of String) = New List(Of String)
                                    Try
                                        Dim reportBalCommand As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                                        Dim cfgReports As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = reportBalCommand.GetReport("AUCLI")
                                        Dim reportParameters As Hashtable = New Hashtable()
                                        reportParameters.Add("@ClsLogVentas", emailto)
                                        reportParameters.Add("@Infoaux1", xmlImportFilePath)
                                        Dim folio As String = String.Format("{0}", Application.StartupPath)

                                        If Not Directory.Exists(folio) Then Directory.CreateDirectory(folio)
                                        Dim rptFile As String = reportBalCommand.GetRPTFilePath(folio, cfgReports.Id)
                                        Dim fileName As String = String.Format("Factura {0}.PDF", xmlImportFilePath)
                                        Dim reportPdf As String = String.Format("{0}\{1}", folio, fileName)

                                        Dim rptCommand As CrystalDecisions.CrystalReports.Engine.ReportDocument = CLS_Report.LoadRPT(rptFile, reportParameters, [GLOBAL].CONFIG.SystemConnectionString)
                                        Using rptCommand
                                            rptCommand.ExportToDisk(ExportFormatType.PortableDocFormat, reportPdf)
                                        End Using
                                        fileList.Add(reportPdf)
                                    Catch
                                    End Try
                                    Dim ConfigUserSupplier As CLS_EstuderConfigurationInfo = EstuderConfig
                                    If fileList.Count > 0 Then Call CLS_Email.SendEmailMessage(ConfigUserSupplier.SmtpServer, ConfigUserSupplier.SmtpPort, ConfigUserSupplier.SmtpLogin, ConfigUserSupplier.SmtpPass, ConfigUserSupplier.SmtpLogin, String.Format("Mensaje de {0}", Company.NombreComercial), emailList, email.Subject, email.Body, False, True, fileList, ConfigUserSupplier.SmtpSSL) Else Call CLS_Email.SendEmailMessage(ConfigUserSupplier.SmtpServer, ConfigUserSupplier.SmtpPort, ConfigUserSupplier.SmtpLogin, ConfigUserSupplier.SmtpPass, ConfigUserSupplier.SmtpLogin, String.Format("Mensaje de {0}", Company.NombreComercial), emailList, email.Subject, email.Body, False, True, Nothing, ConfigUserSupplier.SmtpSSL)
                                    ConfigUserSupplier = Nothing

                                    '--- Delete the resource files generated
                                    Try
                                        For Each fPath As String In fileList
                                            File.Delete(fPath)
                                        Next
                                    Catch
                                    End Try

                                    CountAviso = CountAviso + 1
                                End If
                            End If
                        End If
                    End If

                End If

            Next
            If Not String.IsNullOrEmpty(xmlImportFilePath) Then
                Dim msg As String

                Dim dString As String = String.Empty
                If (DocumentsCount > 0) Then
                    dString = String.Format("El documento {0} no esta registrado", DocumentsCount)
                End If
                If (CountAviso > 0) Then
                    msg = String.Format("Se ha enviado el aviso a {0} clientes, al documento {1}", CountAviso, dString)
                    MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("No Se le ha avisado a ningun cliente")
                End If

            End If

        Catch ex As Exception
            MessageBox.Show("Ocurrió un error al enviar los avisos." & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try

    End Sub

End Class
