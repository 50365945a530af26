Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports System.Collections.Generic
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.CORE.Tools.Security
Imports System.IO
Imports System.Windows.Forms
Imports System.Web.Services
Imports CrystalDecisions.ReportSource
Imports System.Data
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports System.Drawing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports LORVAVEX.CORE.Tools
Imports [Shared] = CrystalDecisions.Shared
Imports CrystalDecisions
Imports LORVAVEX.EVRERA.BusinessLayer.Lists

Namespace BusinessLayer

Partial Public Class CLS_ComprobanteBAL

#Region "Novedades nomina"

    Public Function SendReciboNomina(ComprobanteInfo As CLS_ComprobanteInfo,
                                     GeneralCfg As CLS_EstuderConfigurationInfo,
                                     PrintTemplateInfo As CLS_PrintTemplateInfo,
                                     ConnectionInfo As CLS_DatabaseConnectionInfo) As Integer

        Dim ReportToSend As ReportDocument = New ReportDocument
        Dim report As ReportDocument = ReportToSend
        Dim FileName As String = String.Empty
        Dim pdfFileName As String = String.Empty
        Dim eReportBAL As CLS_ReportBAL
        Dim ReportRPTFilePath As String
        Dim parameters As Hashtable
        Dim pdfFilePath As String = String.Empty
        Dim xmlFilePath As String = String.Empty
        Dim ComprobanteBAL = New CLS_EmailRulerBAL

        Try
            Dim MailTemplateBAL = New CLS_MailTemplateBAL()
            MailTemplateBAL.ConnectionString = Me.ConnectionString

            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
            TipoComprobanteBAL.ConnectionString = Me.ConnectionString

            Dim SerieBAL = New CLS_SerieBAL
            SerieBAL.ConnectionString = Me.ConnectionString

            'Obtener los datos del comprobante
            Dim Serie = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

            'Cargar los datos del comprobante para los valores del dataset
            Dim Data As DataSet = GetReportDataSource(ComprobanteInfo, Serie)

            'Obtener la plantilla de correo electrónico para el tipo de comprobante
            Dim tipocomprobante = TipoComprobanteBAL.GetTipoComprobante(CInt(Serie.OperationType))
            Dim mailTemplate = MailTemplateBAL.GetMailTemplateByTipoComprobante(tipocomprobante)
            If mailTemplate Is Nothing Then
                Throw New Exception("No se encontró una plantilla de correo electrónico para el tipo de comprobante")
            End If

            If String.IsNullOrEmpty(mailTemplate.Email) OrElse Not CLS_Email.IsValidEmailAddress(mailTemplate.Email) Then
                Throw New Exception("No se encontró una plantilla de correo electrónico para el tipo de comprobante")
            End If

            'En el caso de que el parámetro de la conexión de Estuder venga nula, se tiene que crear
            'una conexión hacia él, para poder cargar la configuración
            Dim gGeneralConfigBOL = New CLS_ClientConfiguration()
            gGeneralConfigBOL.ConnectionString = CONFIG.EstuderConnectionString
            If (GeneralCfg Is Nothing) Then
                GeneralCfg = gGeneralConfigBOL.GetConfig()
            End If

            If Not String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then

                If (Serie.BookId > 0) Then

                    Dim leWSFiles As New List(Of String)

                    xmlFilePath = String.Format("{0}{1}{2}.xml", _
                                                mod_path_(gSystemConfig.TempDirectory),
                                                Serie.Serie.Trim(),
                                                ComprobanteInfo.FolioNumber,
                                                Format(Now, "yyyyMMddHHmmss"))

                    If mailTemplate.SendXmlFile Then
                        If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                            System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                        End If


                        If Not ComprobanteInfo Is Nothing Then
                            SaveToFile(ComprobanteInfo, xmlFilePath)
                            leWSFiles.Add(String.Format("<file>{0}</file>", xmlFilePath))
                        Else
                            Throw New Exception("No se encuentra el Id del Comprobante") 'Caso: Internal error code 1.
                        End If
                    End If


                    'Obtener acuse cancelado 

                    Dim eGeneralConfigBAL As New CLS_GeneralConfigBAL()
                    Dim GeneralConfigInfo As CLS_GeneralConfigInfo = eGeneralConfigBAL.LoadGeneralConfiguracion()

                    Dim AcuseCanceladoFilePath As String = String.Empty
                    If GeneralConfigInfo.IsAutoSendAcuse Then
                        If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                            System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                        End If

                        AcuseCanceladoFilePath = String.Format("{0}{1}{2}Acuse.xml", _
                                              mod_path_(gSystemConfig.TempDirectory),
                                              Serie.Serie.Trim(),
                                              ComprobanteInfo.FolioNumber,
                                              Format(Now, "yyyyMMddHHmmss"))

                        If Not ComprobanteInfo Is Nothing Then

                            If (ComprobanteInfo.isCancelledSAT AndAlso ComprobanteInfo.AcuseCancelado.ToString.Trim <> String.Empty) Then
                                SaveAcuseCancelacionToFile(ComprobanteInfo, AcuseCanceladoFilePath)
                                leWSFiles.Add(String.Format("<file>{0}</file>", AcuseCanceladoFilePath))
                            End If

                        Else
                            Throw New Exception("No se encuentra el Id del Comprobante") 'Caso: Internal error code 1.
                        End If

                    End If

                    If mailTemplate.SendPdfFile Then
                        'Si hay que guardar los archivos PDF en la base de datos
                        'es necesario obtenerlos de ahí, caso contrario se deben
                        'de generar para su envío
                        If (GeneralConfigInfo.SavePDFInDB And ComprobanteInfo.PDFFile.Trim <> String.Empty) Then
                            Dim FIleAttachBal = New CLS_FileFieldAttachmentBAL()
                            FIleAttachBal.ConnectionString = ConnectionString
                            Dim fileData = FIleAttachBal.GetFileData(ComprobanteInfo.ComprobanteBookId, _
                                                                      "Value", _
                                                                      ComprobanteInfo.Id, _
                                                                      "SchemaPdfGUID")

                            'Escribe el archivo del comprobante original	
                            CLS_FileAccess.WriteFile(String.Format("{0}", xmlFilePath), fileData)
                        Else
                            'Se coloca el invoice en pdf
                            'para enviar por correo electrónico
                            eReportBAL = New CLS_ReportBAL
                            Dim ReportInfo As CLS_ReportInfo = eReportBAL.GetReport("Factura")
                            If ReportInfo Is Nothing Then
                                Throw New Exception("No se puede enviar el Request Recibo de Nómina, debido a que no se configuró el reporte de Recibo de Nómina") 'Caso: Internal error code 1.
                            End If

                            parameters = New Hashtable
                            parameters.Add("@Id", ComprobanteInfo.Id.ToString)
                            parameters.Add("@BookId", ComprobanteInfo.ComprobanteBookId)
                            parameters.Add("@IsFromCR", 0)

                            If Not Directory.Exists(String.Format("{0}", System.Windows.Forms.Application.StartupPath)) Then
                                Directory.CreateDirectory(String.Format("{0}", System.Windows.Forms.Application.StartupPath))
                            End If
                            ReportRPTFilePath = eReportBAL.GetRPTFilePath(String.Format("{0}", System.Windows.Forms.Application.StartupPath), ReportInfo.Id)

                            'Colocar el QRCode para el archivo PDF
                            Dim QrCodeBAL As New CLS_QRCodeBAL()
                            QrCodeBAL.ConnectionString = CONFIG.SystemConnectionString

                            'Insertar la imagen de QR Code
                            QrCodeBAL.BuildAndInsertQRCode(ComprobanteInfo)

                            report = New ReportDocument
                            report = CLS_ReportBAL.LoadRPT(ReportRPTFilePath, parameters, CONFIG.SystemConnectionString)

                            ' Export ReportDocument
                            Dim objDiskOpts As New DiskFileDestinationOptions

                            objDiskOpts.DiskFileName = String.Format("{0}", xmlFilePath)
                            report.ExportOptions.ExportDestinationType = [Shared].ExportDestinationType.DiskFile
                            report.ExportOptions.ExportFormatType = [Shared].ExportFormatType.WordForWindows
                            report.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                            report.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                            report.ExportOptions.DestinationOptions = objDiskOpts
                            report.Export()

                            objDiskOpts = Nothing

                            report.Close()
                            report.Dispose()

                            'Eliminar la imagen de QR Code
                            Try
                                QrCodeBAL.DeleteQRCode(ComprobanteInfo)
                            Catch
                                'En este caso, no se hace nada
                            End Try
                        End If

                    End If


                    'Enviar el correo electronico
                    'Tomar en cuenta que los adjuntos ya se encuentran en el directorio que se configuró

                    Dim eccs() As String = ComprobanteInfo.Email.Split(";")
                    Dim mailAddress As String
                    Dim MailAttachementList As New List(Of String)

                    If mailTemplate.SendXmlFile Then
                        MailAttachementList.Add(String.Format("<file>{0}</file>", xmlFilePath))
                    End If
                    If mailTemplate.SendPdfFile Then
                        MailAttachementList.Add(String.Format("{0}", xmlFilePath))
                    End If
                    If mailTemplate.SendIdReport > 0 Then
                        MailAttachementList.Add(String.Format("<file>{0}</file>", pdfFileName))
                    End If

                    If GeneralConfigInfo.IsAutoSendAcuse AndAlso ComprobanteInfo.isCancelledSAT AndAlso ComprobanteInfo.AcuseCancelado.Trim <> String.Empty Then
                        MailAttachementList.Add(String.Format("<file>{0}</file>", AcuseCanceladoFilePath))
                    End If


                    leWSFiles = MailAttachementList
                    Dim ttoList As New List(Of String)

                    eccs = ComprobanteInfo.Email.Split(";")
                    If eccs IsNot Nothing AndAlso eccs.Length > 0 Then
                        For Each mailAddress In eccs
                            If CLS_Email.IsValidEmailAddress(mailAddress.Trim) Then
                                'Se cambia esta asignación para que valide los corrreos para To, BCC y CC.	
                                ttoList.Add(mailAddress.Trim)
                            End If
                        Next
                    End If

                    'Si hay más de un correo electrónico para enviar
                    'Definir que los correos adicionales se agreguen en el BCC.

                    Dim to_List As New List(Of String)
                    Dim bcc_List As New List(Of String)

                    If ttoList.Count > 1 Then
                        to_List.Add(ttoList(0))

                        For i As Integer = 1 To ttoList.Count - 1
                            bcc_List.Add(ttoList(i))
                        Next

                        ttoList.Clear()
                        ttoList.Add(to_List(0))

                    End If

                    mailTemplate.Subject = ReplaceVariables(Data, mailTemplate.Subject)
                    mailTemplate.Body = ReplaceVariables(Data, mailTemplate.Body)


                    'Agregar el usuario y password capturado en Estuder, si aplica
                    If Data.Tables("Comprobante").Rows.Count > 0 AndAlso IsNumeric(Data.Tables("Comprobante").Rows(0).Item("ClaveCliente")) Then
                        Dim eu = New EndUser()
                        Dim info = New CLS_ContactUserInfo
                        info = eu.GetContactInfoByClaveCliente(CInt(Data.Tables("Comprobante").Rows(0).Item("ClaveCliente")))

                        If Not IsNothing(info) Then
                            mailTemplate.Body = mailTemplate.Body.Replace("ClaveCliente", info.UserName)
                            mailTemplate.Body = mailTemplate.Body.Replace("Password", info.Password)
                        Else
                            mailTemplate.Body = mailTemplate.Body.Replace("ClaveCliente", String.Empty)
                            mailTemplate.Body = mailTemplate.Body.Replace("Password", String.Empty)
                        End If
                    Else
                        mailTemplate.Body = mailTemplate.Body.Replace("ClaveCliente", String.Empty)
                        mailTemplate.Body = mailTemplate.Body.Replace("Password", String.Empty)
                    End If

                    'Enviar el correo electrónico
                    Try
                        If (mailTemplate.SendByWebService = False) Then
                            If mailTemplate.SendByOutlook Then
                                CLS_Email.SendEmailByOutlook(mailTemplate.Subject, mailTemplate.Body, ttoList, bcc_List, leWSFiles)
                            ElseIf GeneralCfg.SmtpServer.ToLower = strSG Then
                                CLS_Email.SendEmailBySendGrid(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, mailTemplate.Subject, mailTemplate.Body, mailTemplate.Email, mailTemplate.DisplayName, ttoList, bcc_List, leWSFiles)
                            Else
                                gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                                'Cuando se utiliza un SmtpServer que no es SendGrid
                                If (gGeneralConfig.SeEnviaCC) Then
                                    CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, mailTemplate.Email, mailTemplate.DisplayName, ttoList, mailTemplate.Subject, String.Format("{0}" & ControlChars.CrLf & "{1} agradece tu preferencia." & ControlChars.CrLf & "Este es un correo informativo, favor no responder a esta dirección.{2}Se ha enviado tu comprobante electrónico en formato pdf y xml como archivo adjunto.", mailTemplate.Body, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail), False, True, leWSFiles, GeneralCfg.SmtpSSL, bcc_List)
                                Else
                                    For Each email As String In bcc_List
                                        ttoList.Add(email)
                                    Next
                                    CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, mailTemplate.Email, mailTemplate.DisplayName, ttoList, mailTemplate.Subject, String.Format("{0}" & ControlChars.CrLf & "{1} agradece tu preferencia." & ControlChars.CrLf & "Este es un correo informativo, favor no responder a esta dirección.{2}Se ha enviado tu comprobante electrónico en formato pdf y xml como archivo adjunto.", mailTemplate.Body, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail), False, True, leWSFiles, GeneralCfg.SmtpSSL)
                                End If
                            End If
                        Else
                            Dim wsMinetraToolService As New MinetraToolService.Service1

                            Dim fileNameForResponse As String = xmlFilePath.Substring(InStrRev(xmlFilePath, "."))

                            'Enviar el correo electronico
                            Dim errorMessage As String = String.Empty
                            With GeneralCfg
                                wsMinetraToolService.SendInvoiceEmail(.SmtpServer, CStr(.SmtpPort), .SmtpLogin, .SmtpPass,
                                                                      mailTemplate.Email, mailTemplate.DisplayName,
                                                                      mailTemplate.Subject, mailTemplate.Body & ControlChars.CrLf & .ClientName & " agradece su preferencia." & ControlChars.CrLf & "Este es un correo informativo, favor de no responder a esta dirección." & ControlChars.CrLf & .AdministratorEmail,
                                                                      ttoList.ToArray(), CLS_Xml.GetXMLString(String.Format("<file>{0}</file>", xmlFilePath), errorMessage), String.Format("<file>{0}</file>", fileNameForResponse), CLS_FileAccess.GetFileAsByteArray(String.Format("{0}", xmlFilePath)), String.Format("{0}", fileNameForResponse))
                            End With
                        End If
                    Catch ex As Exception
                        If ex.InnerException Is Nothing Then
                            Throw New Exception(String.Format("El correo electrónico no fue enviado, error" & ControlChars.CrLf & "{0}", ex.Message))

                        Else
                            Throw New Exception(String.Format("El correo electrónico no fue enviado, error" & ControlChars.CrLf & "{0}{1}", ex.Message, ex.InnerException.Message))

                        End If

                    End Try

                    'Si se guarda en db entonces el archivo pdf
                    '-se elimina
                    'Si se guarda en fs el xml fue adjuntado y enviado
                    '-entonces se elimina
                    If (GeneralConfigInfo.SavePDFInDB And ComprobanteInfo.PDFFile.Trim = String.Empty) Then
                        ComprobanteInfo.PDFFile = String.Format("{0}", xmlFilePath)
                        If Not String.IsNullOrEmpty(ComprobanteInfo.PDFFile) AndAlso File.Exists(ComprobanteInfo.PDFFile) Then
                            Dim FileAttach = New CLS_FileFieldAttachmentBAL()
                            FileAttach.ConnectionString = ConnectionString

                            FileAttach.UploadFile(ComprobanteInfo.ComprobanteBookId, _
                                                   "Value", _
                                                   ComprobanteInfo.Id, _
                                                   "SchemaPdfGUID", _
                                                   gUsuario.Iniciales, _
                                                   ComprobanteInfo.PDFFile)
                        End If
                    End If

                    ComprobanteInfo.IsSent = True
                    SetStatusEnvio(ComprobanteInfo)

                    Try
                        If System.IO.File.Exists(String.Format("<file>{0}</file>", xmlFilePath)) Then System.IO.File.Delete(xmlFilePath & "_WS")
                        If System.IO.File.Exists(String.Format("{0}", xmlFilePath)) Then System.IO.File.Delete(xmlFilePath & "_WS")
                        If (mailTemplate.SendIdReport > 0) And (System.IO.File.Exists(pdfFileName)) Then System.IO.File.Delete(pdfFileName)
                        If System.IO.File.Exists(String.Format("<file>{0}</file>", AcuseCanceladoFilePath)) Then System.IO.File.Delete(AcuseCanceladoFilePath & "_WS")
                    Catch
                        'No hacer nada
                    End Try

                    Return 1

                Else
                    Throw New Exception("No se envía el Recibo de Nómina, debido a que se envió el Id del Comprobante nulo") 'Caso: Internal error code 1.
                End If

            Else
                Throw New Exception("No se envía el Recibo de Nómina electrónico, debido a que no se configuró el servidor de correo electrónico") 'Caso: Internal error code 1.
            End If

        Catch ex As Exception
            If Not report Is Nothing Then
                report.Close()
                report.Dispose()
            End If
            Throw ex
        Finally
            If Not report Is Nothing Then
                report.Close()
                report.Dispose()
            End If
        End Try
    End Function

#End Region

End Class


End Namespace
