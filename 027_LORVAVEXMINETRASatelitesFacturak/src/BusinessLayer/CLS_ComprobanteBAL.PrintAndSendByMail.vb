Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports LORVAVEX.MINETRA.Satelites.Facturak.MinetraToolService

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

        Public Function SendByMail3(ComprobanteInfo As CLS_ComprobanteInfo, GeneralCfg As CLS_EstuderConfigurationInfo, Optional SendMail As Boolean = True) As Integer
            Dim mTxtReport As New ReportDocument
            Dim mDiskOptions As DiskFileDestinationOptions = Nothing
            Dim mDestination As String
            Dim mReportFile As String
            Dim bp As CLS_RuleInfo
            Dim mAttachmentsArray() As String

            Dim mRuleBal As New CLS_EmailRulerBAL With {
                .ConnectionString = ConnectionString
            }

            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO() With {
                    .ConnectionString = ConnectionString
                }

                Dim mMailTemplateBal As New CLS_MailTemplateBAL() With {
                    .ConnectionString = ConnectionString
                }
                Dim mTipoComprobanteBal As New CLS_TipoComprobanteBAL() With {
                    .ConnectionString = ConnectionString
                }
                Dim mSerieInfo As CLS_SerieInfo = (New CLS_SerieBAL() With {
                    .ConnectionString = ConnectionString
                }).GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                Dim mReportDataSet = GetReportDataSource(ComprobanteInfo, mSerieInfo)

                Dim mTipoComprobanteInfo As CLS_TipoComprobanteInfo = mTipoComprobanteBal.GetTipoComprobante(ComprobanteInfo.OperationType)
                Dim mMailTemplateInfo As CLS_MailTemplateInfo = mRuleBal.GetMailTemplateRuler(ComprobanteInfo, mSerieInfo, mReportDataSet)
                If mMailTemplateInfo Is Nothing Then
                    mMailTemplateInfo = mMailTemplateBal.GetMailTemplateByTipoComprobante(mTipoComprobanteInfo)
                End If

                If mMailTemplateInfo IsNot Nothing Then
                    Dim mConfigBal As New CLS_ClientConfiguration
                    If GeneralCfg Is Nothing Then
                        GeneralCfg = mConfigBal.GetConfig()
                    End If

                    If String.IsNullOrEmpty(GeneralCfg.SmtpServer) = False Then

                        If mSerieInfo.BookId > 0 Then
                            Dim mExportFolder As String = $"{Funciones.mod_path_(MOD_General.gSystemConfig.OutputDirectory)}{Format(Year(ComprobanteInfo.InvoiceDate), "0000")}\{Format(Month(ComprobanteInfo.InvoiceDate), "00")}\{mSerieInfo.Serie}"

                            mDestination = String.Format("{0}\{1}{2}", mExportFolder, mSerieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber)

                            If Directory.Exists(mExportFolder) = False Then Directory.CreateDirectory(mExportFolder)
                            If ComprobanteInfo IsNot Nothing Then
                                SaveToFile(ComprobanteInfo, mDestination)
                            Else
                                Throw (New Exception("No se han enviado parametros al generador de archivos"))
                            End If

                            If mReportDataSet IsNot Nothing AndAlso mReportDataSet.Tables.Count > 0 Then
                                '//Buscamos la regla de selección de Formatos de Impresión
                                bp = GetComprobantePrintRuleEx(ComprobanteInfo, mSerieInfo, mReportDataSet)
                                If bp IsNot Nothing AndAlso bp.PrintTemplate IsNot Nothing Then
                                    Dim bq As New CLS_PrintTemplateBAL()
                                    mReportFile = MOD_General.gSystemConfig.TempDirectory & bq.LookForRPTPublished(bp.PrintTemplate)
                                Else
                                    mReportFile = MOD_General.gSystemConfig.TempDirectory & LookForRPTPublished(ComprobanteInfo)
                                End If

                                mTxtReport.Load(mReportFile)
                                mTxtReport.SetDataSource(mReportDataSet)

                                '//Colocamos los parametros necesarios para leer el QR
                                Dim x() As String = GetConnectionString(ConnectionString)
                                If x Is Nothing OrElse x.Count < 4 Then Throw New Exception("No se pudo obtener la cadena de conexión de la BD")

                                Dim mBalComprobante As New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
                                Dim mDatabaseConnection As New CLS_DatabaseConnectionInfo() With {
                                    .Server = x(0).ToString.Split("="c).Last,
                                    .Database = x(1).ToString.Split("="c).Last,
                                    .UserName = x(2).ToString.Split("="c).Last,
                                    .Password = x(3).ToString.Split("="c).Last
                                }
                                mBalComprobante.LoadQRCodeParameters(mTxtReport, ComprobanteInfo, mDatabaseConnection)
                                '//End QR 

                                mDiskOptions = New DiskFileDestinationOptions()
                                mDiskOptions.DiskFileName = $"{mDestination}.pdf"
                                mTxtReport.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                mTxtReport.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                                mTxtReport.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                mTxtReport.ExportOptions.DestinationOptions = mDiskOptions

                                mTxtReport.Export()
                                mDiskOptions = Nothing

                                If SendMail Then
                                    Dim mEmailList() As String = ComprobanteInfo.Email.Split(New Char() {";"c})
                                    Dim mAttachmentList As New List(Of String)

                                    If mMailTemplateInfo.SendXmlFile Then
                                        mAttachmentList.Add($"{mDestination}.xml")
                                    End If
                                    If mMailTemplateInfo.SendPdfFile Then
                                        mAttachmentList.Add($"{mDestination}.pdf")
                                    End If
                                    mAttachmentsArray = mAttachmentList.ToArray

                                    Dim mTipoComprobanteBALForIsPrinted = New CLS_TipoComprobanteBAL().GetTipoComprobante(ComprobanteInfo.OperationType)
                                    If mTipoComprobanteBALForIsPrinted.TipoCfd = TypeCFD.Ingreso Then
                                        If MOD_General.gSystemConfig.AutomaticSendToPrinterFactura = True Then
                                            'Revisa si tiene el nombre de impresora configurada
                                            If MOD_General.gSystemConfig.PrinterNameFacturas.Trim() <> String.Empty Then
                                                Dim miPrinterName As String = IIf(ComprobanteInfo.IsEspecial = False, _
                                                                                  MOD_General.gSystemConfig.PrinterNameFacturas.Trim(), _
                                                                                  MOD_General.gSystemConfig.PrinterNameFacturasAux.Trim())
                                                If bp IsNot Nothing AndAlso bp.PrinterName.Trim() <> String.Empty Then
                                                    miPrinterName = bp.PrinterName
                                                    ComprobanteInfo.PrintRule = bp
                                                End If
                                                mTxtReport.PrintOptions.PrinterName = miPrinterName
                                            End If
                                            mTxtReport.PrintToPrinter(ComprobanteInfo.Impresiones, False, 0, 0)
                                        End If
                                    Else
                                        If MOD_General.gSystemConfig.AutomaticSendToPrinterNota = True Then
                                            'Revisa si tiene el nombre de impresora configurada
                                            If MOD_General.gSystemConfig.PrinterNameNotas.Trim() <> String.Empty Then
                                                Dim miPrinterName As String = MOD_General.gSystemConfig.PrinterNameNotas.Trim()
                                                If bp IsNot Nothing AndAlso bp.PrinterName.Trim() <> String.Empty Then
                                                    miPrinterName = bp.PrinterName
                                                    ComprobanteInfo.PrintRule = bp
                                                End If
                                                mTxtReport.PrintOptions.PrinterName = miPrinterName
                                            End If
                                            mTxtReport.PrintToPrinter(ComprobanteInfo.Impresiones, False, 0, 0)
                                        End If
                                    End If

                                    mMailTemplateInfo.Subject = ReplaceVariables(mReportDataSet, mMailTemplateInfo.Subject)
                                    mMailTemplateInfo.Body = ReplaceVariables(mReportDataSet, mMailTemplateInfo.Body)
                                    If MOD_General.gSystemConfig.AutomaticSendToMailFactura = True Then
                                        Try
                                            CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort,
                                                                           GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass,
                                                                           mMailTemplateInfo.Email, mMailTemplateInfo.DisplayName, mEmailList,
                                                                           mMailTemplateInfo.Subject, mMailTemplateInfo.Body,
                                                                           False, True, mAttachmentsArray, GeneralCfg.SmtpSSL)

                                            ComprobanteInfo.IsSent = True
                                            SetStatusEnvio(ComprobanteInfo)
                                        Catch ex As Exception
                                            CLS_EventLog.WriteToEventLog($"Cyvivo error al enviar el correo de factura {ComprobanteInfo.FolioSeries} {ComprobanteInfo.FolioNumber} a {ComprobanteInfo.Email}: {ex.Message}",
                                                                         "Cyvivo error al enviar correo de dataOnQ",
                                                                         EventLogEntryType.Error)
                                        End Try
                                    End If
                                    Try
                                        Dim mDestinationAutoFAsoc As String = Funciones.mod_path_(MOD_General.gSystemConfig.OutputDirectory) & "Facturas_" & Format(Year(ComprobanteInfo.InvoiceDate), "0000") & "\" & Format(Month(ComprobanteInfo.InvoiceDate), "00") & "\" & ComprobanteInfo.NumeroControl & "\" & mSerieInfo.Serie.Trim() & ComprobanteInfo.FolioNumber.ToString().Trim() & "\"
                                        If Directory.Exists(mDestinationAutoFAsoc) = False Then Directory.CreateDirectory(mDestinationAutoFAsoc)
                                        mDestinationAutoFAsoc += mSerieInfo.Serie.Trim() & ComprobanteInfo.FolioNumber

                                        FileSystem.FileCopy($"{mDestination}.xml", mDestinationAutoFAsoc.Trim() + ".xml")
                                        FileSystem.FileCopy($"{mDestination}.pdf", mDestinationAutoFAsoc.Trim() + ".pdf")
                                    Catch EX2 As Exception
                                        CLS_EventLog.WriteToEventLog($"Error al copiar los archivos de la factura {ComprobanteInfo.FolioSeries} {ComprobanteInfo.FolioNumber}: {EX2.Message}",
                                                                     "Cyvivo error al enviar correo de dataOnQ",
                                                                     EventLogEntryType.Error)
                                    End Try
                                End If
                            Else
                                Throw (New Exception("No hay DATOS dentro del origen de datos del reporte"))
                            End If
                        Else
                            Throw (New Exception("La serie no tiene configurado la ruta de salida de archivos y de generación"))
                        End If
                    Else
                        Throw (New Exception("No hay servidor SMTP para enviar correos"))
                    End If
                Else
                    Throw (New Exception("No hay plantillas para el tipo de comprobante"))
                End If

            Catch ex As Exception
                If mTxtReport IsNot Nothing Then
                    mTxtReport.Close()
                    mTxtReport.Dispose()
                End If
                Throw ex
            Finally
                If mTxtReport IsNot Nothing Then
                    mTxtReport.Close()
                    mTxtReport.Dispose()
                End If
                If mDiskOptions IsNot Nothing Then mDiskOptions = Nothing
            End Try
        End Function

        Public Function PrintAndSendByMail(ComprobanteInfo As CLS_ComprobanteInfo, Optional Print As Boolean = True, Optional Send As Boolean = True) As Integer
            Dim mReportDataSet As DataSet
            Dim mTxtReport As New ReportDocument
            Dim mDiskOptions As DiskFileDestinationOptions = Nothing
            Dim mDestination As String
            Dim mReportFile As String
            Dim mExportFolder As String

            Dim mGalbedexOnQBAL As New CLS_GalbedexOnQBAL

            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Dim mMailTemplateBal As New CLS_MailTemplateBAL()
                Dim mTipoComprobanteBal As New CLS_TipoComprobanteBAL()
                Dim mTipoComprobanteInfo As CLS_TipoComprobanteInfo = mTipoComprobanteBal.GetTipoComprobante(ComprobanteInfo.OperationType)
                Dim mMailTemplateInfo As CLS_MailTemplateInfo = mMailTemplateBal.GetMailTemplateByTipoComprobante(mTipoComprobanteInfo)

                If mMailTemplateInfo IsNot Nothing Then
                    '//Revisamos la configuración del estuder para el envío de correos
                    Dim mEstuderConfig As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()
                    If String.IsNullOrEmpty(mEstuderConfig.SmtpServer) Then
                        Throw (New Exception("No hay servidor SMTP para enviar correos"))
                    End If

                    Dim mSerieInfo As CLS_SerieInfo
                    mSerieInfo = New CLS_SerieBAL().GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                    If mSerieInfo.BookId <= 0 Then
                        Throw (New Exception("La serie no tiene configurado la ruta de salida de archivos y de generación"))
                    End If

                    Dim mPath As String = Funciones.mod_path_(MOD_General.gSystemConfig.TempDirectory)
                    mExportFolder = mPath
                    If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FormatOutputName.Trim() <> String.Empty Then
                        '//Como se activó la regla de que se obtenga el nombre del archivo(pdf, xml) a partir de la consulta de la plantilla,
                        '//se debe de crear el archivo con su nombre incluido al final
                        mReportDataSet = GetComprobanteDataSource(ComprobanteInfo)

                        Dim mOperationDataTable As DataTable = GetOperationDataTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                        If mOperationDataTable IsNot Nothing Then
                            If mReportDataSet.Tables.Contains("Operations") = False Then
                                mReportDataSet.Tables.Add(mOperationDataTable)
                            End If
                        End If

                        mDestination = String.Format("{0}\{1}", _
                                                           mExportFolder, _
                                                           DeleteCharactersFromFile( _
                                                                                    ReplaceVariables(mReportDataSet, _
                                                                                                     gGeneralConfig.FormatOutputName)))
                    Else
                        mDestination = String.Format("{0}\{1}{2}Facturas_" & Format(Year(ComprobanteInfo.InvoiceDate), "0000").ToString() & Format(Month(ComprobanteInfo.InvoiceDate), "00").ToString() & Date.Today.Day & TimeOfDay.Hour & TimeOfDay.Minute & TimeOfDay.Second & TimeOfDay.Millisecond, _
                                                         mExportFolder, _
                                                         mSerieInfo.Serie.Trim(), _
                                                         ComprobanteInfo.FolioNumber)
                    End If

                    If Directory.Exists(mExportFolder) = False Then Directory.CreateDirectory(mExportFolder)
                    If ComprobanteInfo IsNot Nothing Then
                        SaveToFile(ComprobanteInfo, mDestination)
                    Else
                        Throw (New Exception("No se han enviado parametros al generador de archivos"))
                    End If



                    mReportDataSet = GetReportDataSource(ComprobanteInfo, mSerieInfo)

                    If mReportDataSet IsNot Nothing AndAlso mReportDataSet.Tables.Count > 0 Then
                        '//Buscamos la regla de selección de Formatos de Impresión

                        Dim mPrintTemplate As CLS_PrintTemplateInfo = GetComprobantePrintRule(ComprobanteInfo, mSerieInfo, mReportDataSet)

                        If mPrintTemplate Is Nothing = False Then
                            Dim mPrintTemplateBal = New CLS_PrintTemplateBAL
                            mReportFile = Funciones.mod_path_(MOD_General.gSystemConfig.TempDirectory) & mPrintTemplateBal.LookForRPTPublished(mPrintTemplate)
                        Else
                            mReportFile = Funciones.mod_path_(MOD_General.gSystemConfig.TempDirectory) & LookForRPTPublished(ComprobanteInfo)
                        End If

                        mTxtReport.Load(mReportFile)
                        mTxtReport.SetDataSource(mReportDataSet)

                        '//Colocamos los parametros necesarios para leer el QR
                        Dim mBalComprobante As New CLS_ComprobanteBAL()
                        mBalComprobante.LoadQRCodeParameters(mTxtReport, ComprobanteInfo)
                        '//End QR 

                        mDiskOptions = New DiskFileDestinationOptions()
                        mDiskOptions.DiskFileName = $"{mDestination}.pdf"
                        mTxtReport.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                        mTxtReport.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                        mTxtReport.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                        mTxtReport.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                        mTxtReport.ExportOptions.DestinationOptions = mDiskOptions
                        Try
                            mTxtReport.Export()
                        Catch EX As Exception
                            CLS_EventLog.WriteToEventLog($"Error al exportar el reporte de la factura {ComprobanteInfo.FolioSeries} {ComprobanteInfo.FolioNumber}: {EX.Message}",
                                                         "Cyvivo error al enviar correo de dataOnQ",
                                                         EventLogEntryType.Error)
                            Return 0
                        End Try
                        mDiskOptions = Nothing

                        Dim mQRCodeBal = New CLS_QRCodeBAL() With {.ConnectionString = ConnectionString}
                        mQRCodeBal.DeleteQRCode(ComprobanteInfo)

                        Dim mEmailList() As String = ComprobanteInfo.Email.Split(New Char() {";"c})
                        Dim mAttachmentsArray() As String = {$"{mDestination}.pdf", $"{mDestination}.xml"}

                        mMailTemplateInfo.Subject = ReplaceVariables(mReportDataSet, mMailTemplateInfo.Subject)
                        mMailTemplateInfo.Body = ReplaceVariables(mReportDataSet, mMailTemplateInfo.Body)

                        If mReportDataSet.Tables("Operations").Rows.Count > 0 AndAlso IsNumeric(mReportDataSet.Tables("Operations").Rows(0)("ClientKey")) Then
                            Dim mEndUserBal As New EndUser
                            Dim mContactUserInfo As New CLS_ContactUserInfo
                            mContactUserInfo = mEndUserBal.GetContactInfoByClaveCliente(CInt(mReportDataSet.Tables("Operations").Rows(0)("ClientKey")))

                            If Not IsNothing(mContactUserInfo) Then
                                mMailTemplateInfo.Body = mMailTemplateInfo.Body.Replace("%User%", mContactUserInfo.UserName)
                                mMailTemplateInfo.Body = mMailTemplateInfo.Body.Replace("%Pwd%", mContactUserInfo.Password)
                            Else
                                mMailTemplateInfo.Body = mMailTemplateInfo.Body.Replace("%User%", String.Empty)
                                mMailTemplateInfo.Body = mMailTemplateInfo.Body.Replace("%Pwd%", String.Empty)
                            End If
                        Else
                            mMailTemplateInfo.Body = mMailTemplateInfo.Body.Replace("%User%", String.Empty)
                            mMailTemplateInfo.Body = mMailTemplateInfo.Body.Replace("%Pwd%", String.Empty)
                        End If

                        If Send Then
                            Try
                                If ComprobanteInfo.Email <> String.Empty Then

                                    If mMailTemplateInfo.SendByWebService Then
                                        Dim mMinetraToolService As New LORVAVEX.MINETRA.Satelites.Facturak.MinetraToolService.Service1()
                                        Dim mQrCodeName = mDestination.Substring(InStrRev(mDestination, "\"))

                                        mMinetraToolService.SendInvoiceEmail(mEstuderConfig.SmtpServer,
                                                                             mEstuderConfig.SmtpPort,
                                                                             mEstuderConfig.SmtpLogin,
                                                                             mEstuderConfig.SmtpPass,
                                                                             mMailTemplateInfo.Email,
                                                                             mMailTemplateInfo.DisplayName,
                                                                             mMailTemplateInfo.Subject,
                                                                             mMailTemplateInfo.Body +
                                                                             "<br><br>Se le envía la factura electrónica emitida por cuenta de " + mEstuderConfig.ClientName +
                                                                             "<br>Sin Otro particular por el momento, me despido de usted, quedamos a sus apreciables órdenes cualquier duda o comentario, mándenos un correo a <b><u>" + mEstuderConfig.AdministratorEmail,
                                                                             mEmailList,
                                                                             CLS_Xml.GetXMLString($"{mDestination}.xml"),
                                                                             $"{mQrCodeName}.xml",
                                                                             CLS_FileAccess.GetFileAsByteArray($"{mDestination}.pdf"),
                                                                             $"{mQrCodeName}.pdf")

                                    Else
                                        CLS_Email.SendEmailMessage(mEstuderConfig.SmtpServer, mEstuderConfig.SmtpPort,
                                                                       mEstuderConfig.SmtpLogin, mEstuderConfig.SmtpPass,
                                                                       mMailTemplateInfo.Email, mMailTemplateInfo.DisplayName, mEmailList,
                                                                       mMailTemplateInfo.Subject,
                                                                       $"{mMailTemplateInfo.Body}<br><br>Se le envía la factura electrónica emitida por cuenta de {mEstuderConfig.ClientName}<br>Sin Otro particular por el momento, me despido de usted, quedamos a sus apreciables órdenes cualquier duda o comentario, mándenos un correo a <b><u>{mEstuderConfig.AdministratorEmail}</u></b>",
                                                                       False, True, mAttachmentsArray, mEstuderConfig.SmtpSSL)
                                    End If

                                    ComprobanteInfo.IsSent = True
                                    SetStatusEnvio(ComprobanteInfo)
                                End If
                            Catch ex As Exception
                                If ComprobanteInfo.Email <> String.Empty Then
                                    CLS_EventLog.WriteToEventLog($"Cyvivo error al enviar el correo de factura {ComprobanteInfo.FolioSeries} {ComprobanteInfo.FolioNumber} a {ComprobanteInfo.Email}: {ex.Message}",
                                                                 "Cyvivo error al enviar correo de dataOnQ",
                                                                 EventLogEntryType.Error)
                                End If
                            End Try
                        End If

                        Dim mBtGeneralConfig As New CLS_GeneralConfigBAL

                        If mBtGeneralConfig.LoadGeneralConfiguracion().SavePDFInDB And ComprobanteInfo.PDFFile.Trim() = String.Empty Then

                            '//2. Guardamos el archivo en la BD
                            ComprobanteInfo.PDFFile = $"{mDestination}.pdf"

                            If File.Exists(ComprobanteInfo.PDFFile) Then
                                '//3. Imprimimos el archivo solicitado                        
                                If Print = True Then
                                    '//3.1 Imprimimos el archivo físico de la comprobación
                                    Dim mProcessStartInfo As New ProcessStartInfo(ComprobanteInfo.PDFFile)
                                    mProcessStartInfo.WorkingDirectory = mExportFolder
                                    mProcessStartInfo.Verb = "print"

                                    Using myProcess As New Process()
                                        myProcess.StartInfo = mProcessStartInfo
                                        myProcess.Start()
                                    End Using
                                End If
                                Dim mBalFileFieldAttachmentBal As New CLS_FileFieldAttachmentBAL() With {.ConnectionString = ConnectionString}
                                mBalFileFieldAttachmentBal.UploadFile(ComprobanteInfo.ComprobanteBookId, _
                                                                      "PDFFile", _
                                                                      ComprobanteInfo.Id, _
                                                                      "CLS_ComprobanteInfo", _
                                                                      [GLOBAL].gUsuario.Iniciales, _
                                                                      ComprobanteInfo.PDFFile)
                            End If
                        Else
                            If Print = True Then
                                '//2.1. Enviamos a la impresora la impresión del comprobante para su archivo
                                mTxtReport.PrintToPrinter(ComprobanteInfo.Impresiones, False, 0, 0)
                            End If
                        End If
                        SetStatusEnvio(ComprobanteInfo)

                        Try

                            Dim mUserConfig As CLS_GalbedexOnQInfo = mGalbedexOnQBAL.LoadGeneralConfiguracion()
                            Dim mDestinationAutoFAsoc As String = Funciones.mod_path_(mUserConfig.DirectorioDeSalida) & "Facturas_" & Format(Year(ComprobanteInfo.InvoiceDate), "0000") & "\" & Format(Month(ComprobanteInfo.InvoiceDate), "00") & "\" & ComprobanteInfo.NumeroControl & "\" & mSerieInfo.Serie.Trim() & ComprobanteInfo.FolioNumber.ToString().Trim() & "\"
                            If Directory.Exists(mDestinationAutoFAsoc) = False Then Directory.CreateDirectory(mDestinationAutoFAsoc)
                            mDestinationAutoFAsoc += mSerieInfo.Serie.Trim() & ComprobanteInfo.FolioNumber

                            FileSystem.FileCopy($"{mDestination}.xml", mDestinationAutoFAsoc.Trim() + ".xml")
                            FileSystem.FileCopy($"{mDestination}.pdf", mDestinationAutoFAsoc.Trim() + ".pdf")

                            Try
                                If File.Exists(mDestination + ".xml") Then File.Delete(mDestination + ".xml")
                            Catch ex As Exception
                                '//No se aborta todo el proceso si no se puede borrar el xml temporal
                            End Try

                            Return 1
                        Catch ex As Exception
                            CLS_EventLog.WriteToEventLog($"Error al copiar los archivos de la factura {ComprobanteInfo.FolioSeries} {ComprobanteInfo.FolioNumber}: {ex.Message}",
                                                         "Cyvivo error al enviar correo de dataOnQ",
                                                         EventLogEntryType.Error)
                        End Try
                    Else
                        Throw (New Exception("No hay DATOS dentro del origen de datos del reporte"))
                    End If
                Else
                    Throw (New Exception("No hay plantillas para el tipo de comprobante"))
                End If
            Catch ex As Exception
                Throw ex
            Finally
                If mTxtReport IsNot Nothing Then
                    mTxtReport.Dispose()
                End If
                If mDiskOptions IsNot Nothing Then mDiskOptions = Nothing
            End Try
        End Function
    End Class
End Namespace
