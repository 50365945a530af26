Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL
        Private IsProtected As Boolean
        Public Overridable Function SendByMail(ComprobanteInfo As CLS_ComprobanteInfo, GeneralCfg As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo, PrintTemplateInfo As CLS_PrintTemplateInfo, ConnectionInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo) As Integer
            Dim rptDocument = New ReportDocument
            Dim MailTemplateBAL As CLS_MailTemplateBAL
            Dim MailTemplateInfo As CLS_MailTemplateInfo
            Dim SerieInfo As CLS_SerieInfo
            Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
            Dim EmailListTo As List(Of String)
            Dim ds As DataSet = Nothing
            Dim PDFFilePath As String = String.Empty
            Dim DiskFileDestinationOptions As DiskFileDestinationOptions
            Dim AcuseFilePath As String = String.Empty
            Dim ReportFilePath As String = String.Empty
            Dim EmailList As List(Of String)
            Dim EmailTemplateInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
            Dim FacturakConfigInfo As CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
            Dim ReportBAL As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim HashParameters As Hashtable
            Dim EmailRulerBAL As New CLS_EmailRulerBAL
            Dim ContactUserInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
            Try
                Dim ClientConfig As CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                Dim PrintTemplateBAL As CLS_PrintTemplateBAL
                Dim LicenseByte() As Byte
                Dim dev_ As CLS_ComprobanteBAL
                Dim Counter As Integer
                Dim values() As String
                Dim ReportName As String
                MailTemplateBAL = New CLS_MailTemplateBAL : MailTemplateBAL.ConnectionString = ConnectionString
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL : TipoComprobanteBAL.ConnectionString = ConnectionString
                Dim SerieBAL As New CLS_SerieBAL : SerieBAL.ConnectionString = ConnectionString
                SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                ds = GetReportDataSource(ComprobanteInfo, SerieInfo)
                TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                If Not EsSolicitudCancelacion Then
                    MailTemplateInfo = EmailRulerBAL.GetMailTemplateRuler(ComprobanteInfo, SerieInfo, ds)
                    If MailTemplateInfo Is Nothing Then
                        MailTemplateInfo = MailTemplateBAL.GetMailTemplateByTipoComprobante(TipoComprobanteInfo)
                    End If
                Else
                    EmailTemplateInfo = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate().GetEmailTemplate(CoreFoundation.Enums.ENU_EmailTemplates.TEMPLATE_CANCELATION_REQUEST)
                    MailTemplateInfo = New EntityObjects.CLS_MailTemplateInfo
                    MailTemplateInfo.Body = EmailTemplateInfo.Body
                    MailTemplateInfo.DisplayName = EmailTemplateInfo.DisplayName
                    MailTemplateInfo.Email = EmailTemplateInfo.EmailSender
                    MailTemplateInfo.Subject = EmailTemplateInfo.Subject
                    MailTemplateInfo.SendPdfFile = True
                    MailTemplateInfo.SendXmlFile = True
                    MailTemplateInfo.SendByWebService = False
                    MailTemplateInfo.SendByOutlook = False
                End If
                If Not MailTemplateInfo Is Nothing AndAlso Not String.IsNullOrEmpty(MailTemplateInfo.Email) AndAlso CLS_Email.IsValidEmailAddress(MailTemplateInfo.Email) Then
                    ClientConfig = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
                    ClientConfig.ConnectionString = PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                    If GeneralCfg Is Nothing Then
                        GeneralCfg = ClientConfig.GetConfig
                    End If
                    If String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then
                        Throw New Exception("No se ha definido la configuración de correo.")
                    End If
                    If SerieInfo.BookId > 0 Then
                        EmailList = New List(Of String)
                        If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.FormatOutputName.Trim <> String.Empty Then
                            PDFFilePath = String.Format("{0}{1}.pdf", mod_path_(gSystemConfig.TempDirectory), DeleteCharactersFromFile(ReplaceVariables(ds, gGeneralConfig.FormatOutputName)))
                        Else
                            PDFFilePath = String.Format("{0}{1}{2}.pdf", mod_path_(gSystemConfig.TempDirectory), SerieInfo.Serie.Trim, ComprobanteInfo.FolioNumber)
                        End If
                        If MailTemplateInfo.SendXmlFile Then
                            If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                                System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                            End If
                            If Not ComprobanteInfo Is Nothing Then
                                Me.SaveToFile(ComprobanteInfo, PDFFilePath)
                                EmailList.Add(String.Format("{0}.xml", PDFFilePath))
                            Else
                                Throw New Exception("No se ha hallado el comprobante.")
                            End If
                        End If
                        FacturakConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                        If FacturakConfigInfo.IsAutoSendAcuse Then
                            If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                                System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                            End If
                            AcuseFilePath = String.Format("{0}Acuse-{1}{2}_{3}.xml", mod_path_(gSystemConfig.TempDirectory), SerieInfo.Serie.Trim, ComprobanteInfo.FolioNumber, Format(Now, "dd-MM-yyyy"))
                            If Not ComprobanteInfo Is Nothing Then
                                If ComprobanteInfo.isCancelledSAT Then
                                    If ComprobanteInfo.AcuseCancelado.ToString.Trim <> String.Empty Then
                                        SaveAcuseCancelacionToFile(ComprobanteInfo, AcuseFilePath)
                                        EmailList.Add(String.Format("{0}.xml", AcuseFilePath))
                                    End If
                                End If
                            Else
                                Throw New Exception("No se ha hallado el comprobante.")
                            End If
                        End If
                        If MailTemplateInfo.SendPdfFile Then
                            If FacturakConfigInfo.SavePDFInDB And ComprobanteInfo.PDFFile.Trim <> String.Empty Then
                                LicenseByte = New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL() With {
                                    .ConnectionString = Me.ConnectionString
                                }.GetFileData(ComprobanteInfo.ComprobanteBookId, "colFileComprobante", ComprobanteInfo.Id, "colFileNameComprobante")
                                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(String.Format("{0}.pdf", PDFFilePath), LicenseByte)
                            Else
                                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                                    If Not PrintTemplateInfo Is Nothing Then
                                        PrintTemplateBAL = New CLS_PrintTemplateBAL()
                                        ReportName = mod_path_(gSystemConfig.TempDirectory) & PrintTemplateBAL.LookForRPTPublished(PrintTemplateInfo)
                                    Else
                                        ReportName = mod_path_(gSystemConfig.TempDirectory) & LookForRPTPublished(ComprobanteInfo)
                                    End If
                                    rptDocument.Load(ReportName)
                                    rptDocument.SetDataSource(ds)
                                    dev_ = New CLS_ComprobanteBAL() With {
                                        .ConnectionString = ConnectionString
                                    }
                                    If Not ConnectionInfo Is Nothing Then
                                        dev_.LoadQRCodeParameters(rptDocument, ComprobanteInfo, ConnectionInfo)
                                    Else
                                        dev_.LoadQRCodeParameters(rptDocument, ComprobanteInfo)
                                    End If
                                    If FaltanValoresEnComprobante(ComprobanteInfo) Then
                                        Save(ComprobanteInfo, DateTime.MinValue)
                                    End If
                                    Dim QRCodeBAL As New CLS_QRCodeBAL() With {
                                        .ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                                    }
                                    QRCodeBAL.BuildAndInsertQRCode(ComprobanteInfo)
                                    DiskFileDestinationOptions = New DiskFileDestinationOptions()
                                    DiskFileDestinationOptions.DiskFileName = String.Format("{0}.pdf", PDFFilePath)
                                    rptDocument.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                    rptDocument.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                    rptDocument.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                                    rptDocument.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                    rptDocument.ExportOptions.DestinationOptions = DiskFileDestinationOptions
                                    rptDocument.Export()
                                    DiskFileDestinationOptions = Nothing
                                    QRCodeBAL.DeleteQRCode(ComprobanteInfo)
                                Else
                                    Throw New Exception("El DOM no se ha podido cargar. Por lo tanto no se puede enviar el PDF como adjunto; por favor contacte al Administrador del Sistema.")
                                End If
                            End If
                        End If
                        If MailTemplateInfo.SendIdReport > 0 Then
                            ReportBAL = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                            Dim ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo()
                            ReportInfo = ReportBAL.GetReport(MailTemplateInfo.SendIdReport)
                            HashParameters = New Hashtable
                            HashParameters.Add("numero_control", ComprobanteInfo.NumeroControl.ToString.Trim)
                            HashParameters.Add("print_output_text", 0)
                            Dim tbl = ReportBAL.GetReportTableFromStoredProcedure(ReportInfo, HashParameters)
                            If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 AndAlso ReportBAL.IsCrystalReport(MailTemplateInfo.SendIdReport) Then
                                'SE REQUIERE EL ARCHIVO
                                Dim ReportLocationPath = ReportBAL.GetRPTFilePath(System.Windows.Forms.Application.StartupPath, MailTemplateInfo.SendIdReport)
                                If Not ReportLocationPath Is Nothing AndAlso ReportLocationPath.Trim <> String.Empty Then
                                    Dim ModifiedReportDocument = New CrystalDecisions.CrystalReports.Engine.ReportDocument()
                                    ReportFilePath = gSystemConfig.TempDirectory & String.Format("{0}.pdf", ComprobanteInfo.NumeroControl.ToString.Trim)
                                    Dim SourceReportDocument = CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL.LoadRPT(ReportLocationPath, HashParameters)
                                    DiskFileDestinationOptions = New DiskFileDestinationOptions() With {
                                        .DiskFileName = ReportFilePath
                                    }
                                    SourceReportDocument.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                    SourceReportDocument.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                    SourceReportDocument.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                                    SourceReportDocument.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                    SourceReportDocument.ExportOptions.DestinationOptions = DiskFileDestinationOptions
                                    SourceReportDocument.Export()
                                    SourceReportDocument.Close()
                                    SourceReportDocument.Dispose()
                                    ModifiedReportDocument.Dispose()
                                    DiskFileDestinationOptions = Nothing
                                End If
                            End If
                        End If
                        Dim EmailSender = ComprobanteInfo.Email.Split(";"c)
                        Dim AttachmentList As List(Of String)
                        AttachmentList = New List(Of String)
                        If MailTemplateInfo.SendXmlFile _
                            Then AttachmentList.Add(String.Format("{0}.xml", PDFFilePath))
                        If MailTemplateInfo.SendPdfFile _
                            Then AttachmentList.Add(String.Format("{0}.pdf", PDFFilePath))
                        If MailTemplateInfo.SendIdReport > 0 AndAlso ReportFilePath <> String.Empty _
                            Then AttachmentList.Add(String.Format("{0}", ReportFilePath))
                        If FacturakConfigInfo.IsAutoSendAcuse Then
                            If ComprobanteInfo.isCancelledSAT Then
                                If ComprobanteInfo.AcuseCancelado.Trim <> String.Empty _
                                    Then AttachmentList.Add(String.Format("{0}.xml", AcuseFilePath))
                            End If
                        End If
                        EmailList = AttachmentList
                        EmailListTo = New List(Of String)
                        values = ComprobanteInfo.Email.Split(";"c)
                        If Not values Is Nothing AndAlso values.Length > 0 Then
                            For Each item In values
                                If CLS_Email.IsValidEmailAddress(item.Trim()) Then
                                    EmailListTo.Add(item.Trim())
                                End If
                            Next
                        End If
                        Dim lstTmpTo = New List(Of String)
                        Dim lstTmpCC = New List(Of String)
                        If EmailListTo.Count > 1 Then
                            lstTmpTo.Add(EmailListTo.Item(0))
                            For Counter = 1 To EmailListTo.Count - 1
                                lstTmpCC.Add(EmailListTo.Item(Counter))
                            Next
                            EmailListTo.Clear()
                            EmailListTo.Add(lstTmpTo.Item(0))
                        End If
                        MailTemplateInfo.Subject = ReplaceVariables(ds, MailTemplateInfo.Subject)
                        MailTemplateInfo.Body = ReplaceVariables(ds, MailTemplateInfo.Body)
                        'ES NECESARIO CONSULTAR EL CLIENTE
                        If ds.Tables("CONTACT_INFO").Rows.Count > 0 AndAlso IsNumeric(ds.Tables("CONTACT_INFO").Rows(0).Item("NumeroCliente")) Then
                            Dim EndUser = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser
                            ContactUserInfo = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                            ContactUserInfo = EndUser.GetContactInfoByClaveCliente(CInt(ds.Tables("CONTACT_INFO").Rows(0).Item("NumeroCliente")))
                            If Not IsNothing(ContactUserInfo) Then
                                MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("usuario_username", ContactUserInfo.UserName)
                                MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("usuario_password", ContactUserInfo.Password)
                            Else
                                MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("usuario_username", String.Empty)
                                MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("usuario_password", String.Empty)
                            End If
                        Else
                            MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("usuario_username", String.Empty)
                            MailTemplateInfo.Body = MailTemplateInfo.Body.Replace("usuario_password", String.Empty)
                        End If
                        Try
                            If MailTemplateInfo.SendByWebService = False Then
                                If MailTemplateInfo.SendByOutlook = False Then
                                    If GeneralCfg.SmtpServer.ToLower = "smtp.sendgrid.net" Then
                                        Call CLS_Email.SendEmailBySendGrid(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, MailTemplateInfo.Subject, MailTemplateInfo.Body, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, EmailListTo, lstTmpCC, EmailList)
                                    Else
                                        gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                                        If gGeneralConfig.SeEnviaCC Then
                                            Call CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, EmailListTo, MailTemplateInfo.Subject, String.Format("{0}<br />Atentamente,<br /> {1}.<br /> Email: {2}", MailTemplateInfo.Body, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail), False, True, EmailList, GeneralCfg.SmtpSSL, lstTmpCC)
                                        Else
                                            For Each item In lstTmpCC
                                                EmailListTo.Add(item)
                                            Next
                                            Call CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, EmailListTo, MailTemplateInfo.Subject, String.Format("{0}<br />Atentamente,<br /> {1}.<br /> Email: {2}", MailTemplateInfo.Body, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail), False, True, EmailList, GeneralCfg.SmtpSSL)
                                        End If
                                    End If
                                Else
                                    Call CLS_Email.SendEmailByOutlook(MailTemplateInfo.Subject, MailTemplateInfo.Body, EmailListTo, lstTmpCC, EmailList)
                                End If
                            Else
                                Dim ToolService As New MinetraToolService.Service1
                                Dim m_FileName = PDFFilePath.Substring(InStrRev(PDFFilePath, "\"))
                                Dim m_XmlError As String = String.Empty
                                ToolService.SendInvoiceEmail(
                                    GeneralCfg.SmtpServer,
                                    GeneralCfg.SmtpPort,
                                    GeneralCfg.SmtpLogin,
                                    GeneralCfg.SmtpPass,
                                    MailTemplateInfo.Email,
                                    MailTemplateInfo.DisplayName,
                                    MailTemplateInfo.Subject,
                                    MailTemplateInfo.Body & "<br />Atentamente,<br /> " & GeneralCfg.ClientName & ".<br /> Email: " & GeneralCfg.AdministratorEmail,
                                    EmailListTo.ToArray(),
                                    PROCNASA.BusinessLayer.CLS_Xml.GetXMLString(String.Format("{0}.xml", PDFFilePath), m_XmlError),
                                    String.Format("{0}.xml", m_FileName),
                                    PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(String.Format("{0}.pdf", PDFFilePath)),
                                    String.Format("{0}.pdf", m_FileName))
                            End If
                        Catch ex As Exception
                            If ex.InnerException Is Nothing Then
                                Throw New Exception(String.Format("Ha sido imposible enviar el correo electrónico. Por favor revise la configuración de correo. Error: {0}", ex.Message))
                            Else
                                Throw New Exception(String.Format("Ha ocurrido el siguiente error al cargar la configuración. Error: {0}. {1}", ex.Message, ex.InnerException.Message))
                            End If
                        End Try
                        If FacturakConfigInfo.SavePDFInDB And ComprobanteInfo.PDFFile.Trim = String.Empty Then
                            ComprobanteInfo.PDFFile = String.Format("{0}.pdf", PDFFilePath)
                            If Not String.IsNullOrEmpty(ComprobanteInfo.PDFFile) AndAlso System.IO.File.Exists(ComprobanteInfo.PDFFile) = True Then
                                Dim mod_File As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL() With {
                                    .ConnectionString = Me.ConnectionString
                                    }
                                mod_File.UploadFile(ComprobanteInfo.ComprobanteBookId, "colFileComprobante", ComprobanteInfo.Id, "colFileNameComprobante", PROCNASA.GLOBAL.gUsuario.Iniciales, ComprobanteInfo.PDFFile)
                            End If
                        End If
                        ComprobanteInfo.IsSent = True
                        Me.SetStatusEnvio(ComprobanteInfo)
                        Try
                            If System.IO.File.Exists(String.Format("{0}.xml", PDFFilePath)) Then
                                System.IO.File.Delete(PDFFilePath & ".xml")
                            End If
                            If System.IO.File.Exists(String.Format("{0}.pdf", PDFFilePath)) Then
                                System.IO.File.Delete(PDFFilePath & ".pdf")
                            End If
                            If MailTemplateInfo.SendIdReport > 0 And System.IO.File.Exists(ReportFilePath) Then
                                System.IO.File.Delete(ReportFilePath)
                            End If
                            If System.IO.File.Exists(String.Format("{0}.xml", AcuseFilePath)) Then
                                System.IO.File.Delete(AcuseFilePath & ".xml")
                            End If
                        Catch
                        End Try
                        Return 1
                    Else
                        Throw New Exception("No se ha definido la serie del comprobante.")
                    End If
                Else
                    Throw New Exception("El código de barras no ha sido generado.")
                End If
            Catch ex As Exception
                If Not rptDocument Is Nothing Then
                    rptDocument.Close()
                    rptDocument.Dispose()
                End If
                Throw ex
            Finally
                If Not rptDocument Is Nothing Then
                    rptDocument.Close()
                    rptDocument.Dispose()
                End If
            End Try
        End Function
        Public Function FaltanValoresEnComprobante(ByRef m_ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            FaltanValoresEnComprobante = False
            Dim ds As New DataSet("XmlDoc")
            Dim Index As Integer
            Dim IndexEnd As Integer
            Dim m_AddendaBAL As New CLS_AddendaBAL()
            Dim _OriginalCFDXML As String = m_ComprobanteInfo.CFDXML
            If Not String.IsNullOrEmpty(m_ComprobanteInfo.CFDXML.Trim) Then
                If m_AddendaBAL.CFDXMLAlreadyHasAddenda(m_ComprobanteInfo.CFDXML) Then
                    m_AddendaBAL.RemoveAddendaNode(m_ComprobanteInfo)
                End If
            End If
            If m_ComprobanteInfo.TotalEnLetras = String.Empty Or m_ComprobanteInfo.TotalEnLetras = String.Empty Then
                FaltanValoresEnComprobante = True
                m_ComprobanteInfo.TotalEnLetras = CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(m_ComprobanteInfo.Total)
            End If
            If m_ComprobanteInfo.CertificadoSAT = String.Empty Or m_ComprobanteInfo.CertificadoSAT = String.Empty Then
                FaltanValoresEnComprobante = True
                If m_ComprobanteInfo.CFDXML.ToLower.Contains("<timbrefiscaldigital ") Then
                    Dim j As Integer
                    j = m_ComprobanteInfo.CFDXML.ToLower.IndexOf("<timbrefiscaldigital ")
                    Index = m_ComprobanteInfo.CFDXML.ToLower.IndexOf("nocertificadosat=", j) + 18
                    IndexEnd = m_ComprobanteInfo.CFDXML.ToLower.IndexOf("""", Index)
                    m_ComprobanteInfo.CertificadoSAT = m_ComprobanteInfo.CFDXML.Substring(Index, IndexEnd - Index)
                Else
                    If m_ComprobanteInfo.CertificateSerialNumber = "0" Then
                        m_ComprobanteInfo.CertificadoSAT = ""
                    Else
                        If m_ComprobanteInfo.Version <> "3.3" AndAlso m_ComprobanteInfo.Version <> "4.0" Then
                            Throw New Exception("No se ha implementado la lógica de búsqueda para este comprobante.")
                        End If
                    End If
                End If
            End If
            If m_ComprobanteInfo.TimbreDigital = String.Empty Or m_ComprobanteInfo.CertificadoSAT = String.Empty Then
                FaltanValoresEnComprobante = True
                If m_ComprobanteInfo.CFDXML.ToLower.Contains("<timbrefiscaldigital ") Then
                    Dim j As Integer
                    j = m_ComprobanteInfo.CFDXML.ToLower.IndexOf("<timbrefiscaldigital ")
                    Index = m_ComprobanteInfo.CFDXML.ToLower.IndexOf("sellosat=", j) + 10
                    IndexEnd = m_ComprobanteInfo.CFDXML.ToLower.IndexOf("""", Index)
                    m_ComprobanteInfo.TimbreDigital = m_ComprobanteInfo.CFDXML.Substring(Index, IndexEnd - Index)
                Else
                    If m_ComprobanteInfo.CertificateSerialNumber = "0" Then
                        m_ComprobanteInfo.TimbreDigital = ""
                    Else
                        If m_ComprobanteInfo.Version <> "3.3" AndAlso m_ComprobanteInfo.Version <> "4.0" Then
                            Throw New Exception("No se ha implementado la lógica de búsqueda para este comprobante.")
                        End If
                    End If
                End If
            End If
            m_ComprobanteInfo.CFDXML = _OriginalCFDXML
        End Function
    End Class
End Namespace
