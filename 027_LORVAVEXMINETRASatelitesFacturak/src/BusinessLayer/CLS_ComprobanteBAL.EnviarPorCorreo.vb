' Takes an issued invoice (comprobante) and turns it into output. It saves the invoice to a file,
' renders a PDF from a Crystal Reports template, can print that PDF, can email the files to the
' customer, and copies the XML and PDF to a final folder. The steps run in a fixed order: look up
' the series, data set and mail template; build the output folder and base file name; save and
' export; print; mail; copy. When the DraroTro_To_Facturak import process is passed in, each
' failure also writes a status record through CLS_FilesGenericDAO before the exception is raised
' to the caller. The shared globals gSystemConfig and gGeneralConfig drive folder layout and
' naming, and the mail step reloads gGeneralConfig.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.EnumsManagerCFD
Imports LORVAVEX.EVRERA.GLOBAL
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.EnumsManagerFacturak
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

Namespace BusinessLayer

    Partial Public Class CLS_ComprobanteBAL
        ' The texts this piece reads by name, from the assembly's resources.
        ' The values after the name fill the text's placeholders (a text the resources lack is its name).
        Private NotInheritable Class Resources
            ''' <summary>
            ''' Looks up a resource text by name and fills its numbered placeholders from Args. For
            ''' example, GetString("StartingProcess", "16") puts "16" into {0}.
            ''' </summary>
            Public Shared Function GetString(ByVal Name As String, ParamArray Args() As Object) As String
                ' A resource that is not found falls back to its own name, so a missing text still
                ' shows up readable in the event log instead of as an empty entry.
                Dim Text As String = If(My.Resources.ResourceManager.GetString(Name), Name)
                ' With no arguments the text is returned untouched. Braces in a text used without
                ' arguments therefore never reach String.Format, which would raise on them.
                Return If(Args.Length = 0, Text, String.Format(Text, Args))
            End Function
        End Class

#Region "Methods"

#Region "Enviar Por Correo 3"


        ''' <summary>
        ''' Puts one invoice through save, export, optional print and optional mail, and raises on
        ''' every failure it does not swallow. ProcesoImportacion is compared against the name of an
        ''' eImportProcess value, not the value itself. For that process, FacturakFileNameTXT_A
        ''' supplies the base file name and is also the key of the status record. PrintNameAux is
        ''' the printer used for invoices marked IsEspecial.
        ''' </summary>
        Public Function SendByMail3(ComprobanteInfo As CLS_ComprobanteInfo, OperacionInfo As CLS_OperacionInfo, SendToMail As Boolean, SendToPrint As Boolean, PrintName As String, PrintNameAux As String, Optional ProcesoImportacion As String = "", Optional FacturakFileNameTXT_A As String = "") As Integer

            Dim CrReportDocument As New ReportDocument()
            Dim objRptDOC_Opt As DiskFileDestinationOptions = Nothing
            Dim filename As String
            Dim fileReportName As String

            Dim listAdjuntos As New List(Of String)

            Dim directoryName As String
            Dim printerFilePath As String

            Dim printerName As String

            Dim serieInfo As CLS_SerieInfo

            Dim dsReportDatasource As DataSet
            Dim mailTemplateInfo As CLS_MailTemplateInfo

            Dim tipoComprobanteInfo As CLS_TipoComprobanteInfo
            Dim tipoComprobanteBAL As CLS_TipoComprobanteBAL
            Dim mailTemplateBAL As CLS_MailTemplateBAL

            Dim equeue As Integer

            ' This is the only collaborator here that receives this instance's ConnectionString.
            ' The other BAL objects are built with their defaults.
            Dim emailRulerBAL As New CLS_EmailRulerBAL With {.ConnectionString = Me.ConnectionString}

            Dim rulerInfo As CLS_RuleInfo

            Try
                CLS_EventLog.WriteToEventLog(Resources.GetString("StartingProcess", "16"), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                mailTemplateBAL = New CLS_MailTemplateBAL()
                tipoComprobanteBAL = New CLS_TipoComprobanteBAL()
                ' The series is looked up first because both the report data set and the template
                ' ruler take it as input.
                serieInfo = New CLS_SerieBAL().GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                dsReportDatasource = GetReportDataSource(ComprobanteInfo, serieInfo)
                tipoComprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

                ' A template chosen by rule wins. The template tied to the document type is only
                ' the fallback when no rule matches.
                mailTemplateInfo = emailRulerBAL.GetMailTemplateRuler(ComprobanteInfo, serieInfo, dsReportDatasource)
                If mailTemplateInfo Is Nothing Then
                    mailTemplateInfo = mailTemplateBAL.GetMailTemplateByTipoComprobante(tipoComprobanteInfo)
                End If

                If mailTemplateInfo IsNot Nothing Then
                    ' The SMTP configuration is read only once a template exists. An empty
                    ' SmtpServer rejects the invoice before any file is written.
                    Dim clientConfig As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()
                    If Not String.IsNullOrEmpty(clientConfig.SmtpServer) Then
                        ' A BookId of zero or below sends control to the rejection branch further
                        ' down, so nothing is saved or exported for that series.
                        If serieInfo.BookId > 0 Then
                            'Si se utiliza una Serie del Sistema

                            If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak Then
                                    ' Here the folder is built from the current year and month
                                    ' plus the series, so it is Output\Xml_Sellado\yyyy\MM\Serie
                                    ' under the output directory.
                                    directoryName = String.Format("{0}\Xml_Sellado\{1}\{2}\{3}", mod_path_(gSystemConfig.OutputDirectory), Format(Now, "yyyy"), Format(Now, "MM"), serieInfo.Serie)
                                Else
                                    ' This folder name is spelled differently from the Veldavik
                                    ' branch, so the two write to separate trees. Year and month
                                    ' come from the invoice date here, while the Veldavik branch
                                    ' uses the current date.
                                    directoryName = String.Format("{0}\Xml_Selado\{1}\{2}\{3}", mod_path_(gSystemConfig.OutputDirectory), Format(Year(ComprobanteInfo.InvoiceDate), "0000"), Format(Month(ComprobanteInfo.InvoiceDate), "00"), serieInfo.Serie)
                                End If

                            Else
                                ' DraroTro_To_Facturak writes into one flat folder, with no year,
                                ' month or series levels.
                                directoryName = String.Format("{0}\Xml_Sellado", mod_path_(gSystemConfig.OutputDirectory))
                            End If

                            ' A non-blank FormatOutputName pattern takes over naming for every
                            ' process except DraroTro_To_Facturak. Otherwise the name is the
                            ' series and folio, for example series "A" with folio 15 gives "A_15".
                            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.FormatOutputName.Trim() <> String.Empty Then
                                ' The operation row is added to the report data set before the
                                ' name is built from that data set. It is skipped when a table
                                ' named op_operation is already there, so the same table is never
                                ' added twice.
                                Dim dtOperation = GetOperationDataTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                                If dtOperation IsNot Nothing AndAlso Not dsReportDatasource.Tables.Contains("op_operation") Then
                                    dsReportDatasource.Tables.Add(dtOperation)
                                End If
                                If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                    ' The pattern is resolved against the report data set and then
                                    ' passed through DeleteCharactersFromFile before it becomes
                                    ' part of the path.
                                    filename = String.Format("{0}\{1}", directoryName, DeleteCharactersFromFile(ReplaceVariables(dsReportDatasource, gGeneralConfig.FormatOutputName)))
                                Else
                                    ' Mid keeps everything except the last four characters, so
                                    ' "ABC123.txt" becomes "ABC123". A name shorter than four
                                    ' characters makes the length negative and Mid raises.
                                    filename = String.Format("{0}\{1}", directoryName, Mid(FacturakFileNameTXT_A, 1, FacturakFileNameTXT_A.Length - 4))
                                End If
                            Else
                                If ProcesoImportacion <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                    ' filename carries no extension. Later steps append ".xml" or
                                    ' ".pdf" to it to get the attachment and copy paths.
                                    filename = String.Format("{0}\{1}_{2}", directoryName, serieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber)
                                Else
                                    filename = String.Format("{0}\{1}", directoryName, Mid(FacturakFileNameTXT_A, 1, FacturakFileNameTXT_A.Length - 4))
                                End If
                            End If

                            ' The folder must exist before the save and the PDF export write into
                            ' it.
                            If Not Directory.Exists(directoryName) Then
                                Directory.CreateDirectory(directoryName)
                            End If

                            If ComprobanteInfo IsNot Nothing Then
                                ' The save happens before export and mail, because the XML
                                ' attachment and the final copy both refer to filename with ".xml"
                                ' appended.
                                SaveToFile(ComprobanteInfo, filename)
                            Else
                                Throw New Exception(Resources.GetString("ErrSaveFile"))
                            End If

                            ' The render, print, mail and copy path needs a data set with at least
                            ' one table. A null or empty data set falls through to the error
                            ' branch after this block.
                            If dsReportDatasource IsNot Nothing AndAlso dsReportDatasource.Tables.Count > 0 Then
                                ' A print rule that names its own template overrides the template
                                ' looked up for the invoice. Either way the .rpt file is resolved
                                ' inside TempDirectory.
                                rulerInfo = GetComprobantePrintRuleEx(ComprobanteInfo, serieInfo, dsReportDatasource)

                                If rulerInfo IsNot Nothing AndAlso rulerInfo.PrintTemplate IsNot Nothing Then
                                    Dim printTemplateBAL = New CLS_PrintTemplateBAL()
                                    fileReportName = Path.Combine(gSystemConfig.TempDirectory, printTemplateBAL.LookForRPTPublished(rulerInfo.PrintTemplate))
                                Else
                                    fileReportName = Path.Combine(gSystemConfig.TempDirectory, LookForRPTPublished(ComprobanteInfo))
                                End If
                                CLS_EventLog.WriteToEventLog(Resources.GetString("LoadingPrinter"), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))
                                ' The report is loaded and bound to the same data set that built
                                ' the file name. The same data set later fills the mail subject
                                ' and body.
                                CrReportDocument.Load(fileReportName)
                                CrReportDocument.SetDataSource(dsReportDatasource)
                                CLS_EventLog.WriteToEventLog(Resources.GetString("ExportingXmlPdf"), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))

                                ' This is a separate CLS_ComprobanteBAL instance, not Me. It is
                                ' reused further down to compute the output file name for the
                                ' final copy.
                                Dim comprobanteBAL As New CLS_ComprobanteBAL()
                                ' The QR parameters must be on the report before Export, or the
                                ' PDF is rendered without them.
                                comprobanteBAL.LoadQRCodeParameters(CrReportDocument, ComprobanteInfo)

                                objRptDOC_Opt = New DiskFileDestinationOptions
                                ' The PDF is written next to the saved invoice under the same base
                                ' name, which is the path the attachment and copy steps expect.
                                objRptDOC_Opt.DiskFileName = String.Format("{0}.pdf", filename)
                                CrReportDocument.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile

                                CrReportDocument.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                                CrReportDocument.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                CrReportDocument.ExportOptions.DestinationOptions = objRptDOC_Opt
                                ' Export writes the PDF to disk synchronously. Everything after
                                ' this line can rely on filename.pdf existing.
                                CrReportDocument.Export()

                                Try
                                    ' The stored QR code is removed once the PDF has been
                                    ' rendered. Any failure here is ignored, so it never stops
                                    ' printing or mailing.
                                    Dim qrBAL As New CLS_QRCodeBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                                    qrBAL.DeleteQRCode(ComprobanteInfo)
                                Catch ex As Exception
                                End Try


                                objRptDOC_Opt = Nothing


                                Dim receivers As New List(Of String)

                                Dim addresses As String() = ComprobanteInfo.Email.Split(";"c)
                                If addresses IsNot Nothing AndAlso addresses.Length > 0 Then
                                    For Each mailAddress In addresses
                                        If CLS_Email.IsValidEmailAddress(mailAddress.Trim()) Then
                                            receivers.Add(mailAddress.Trim())
                                        End If
                                    Next
                                End If

                                Dim arrReceiver As New List(Of String)
                                Dim arrListCC As New List(Of String)

                                ' With two or more valid addresses, the first becomes the only
                                ' direct recipient and the rest move to the CC list. With one
                                ' address the CC list stays empty. With none, receivers is empty
                                ' when the mail step runs.
                                If receivers.Count > 1 Then
                                    arrReceiver.Add(receivers(0))
                                    For i As Integer = 1 To receivers.Count - 1
                                        arrListCC.Add(receivers(i).Trim)
                                    Next

                                    receivers.Clear()
                                    receivers.Add(arrReceiver(0).Trim)
                                End If

                                Dim templateAttachments As New List(Of String)
                                ' The template's flags decide whether the generated XML and PDF
                                ' are attached. Extra files from the operation are added only when
                                ' their paths exist on disk.
                                If mailTemplateInfo.SendXmlFile Then
                                    templateAttachments.Add(String.Format("{0}.xml", filename))
                                End If

                                If mailTemplateInfo.SendPdfFile Then
                                    templateAttachments.Add(String.Format("{0}.pdf", filename))
                                End If

                                If OperacionInfo IsNot Nothing Then
                                    If OperacionInfo.PDFFile.Trim() <> String.Empty AndAlso File.Exists(OperacionInfo.PDFFile) Then
                                        templateAttachments.Add(String.Format("{0}", OperacionInfo.PDFFile))
                                    End If
                                End If

                                If OperacionInfo IsNot Nothing Then
                                    ' Observaciones2 is treated as a file path here. It becomes an
                                    ' attachment only when a file exists at that path.
                                    If OperacionInfo.Observaciones2 <> String.Empty AndAlso File.Exists(OperacionInfo.Observaciones2) Then
                                        templateAttachments.Add(String.Format("{0}", OperacionInfo.Observaciones2))
                                    End If
                                End If

                                listAdjuntos = templateAttachments

                                CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("SendingDocEmail"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString()), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))
                                'Envio a la impresora antes de enviar el correo
                                If SendToPrint Then
                                    Try

                                        ' Client names whose second to fourth characters are "TRB"
                                        ' print landscape and duplex. A name shorter than four
                                        ' characters makes Substring raise, and the empty Catch
                                        ' ignores that.
                                        If clientConfig.ClientName.Substring(1, 3).ToUpper() = "TRB" Then
                                            CrReportDocument.PrintOptions.PaperOrientation = PaperOrientation.Landscape
                                            CrReportDocument.PrintOptions.PrinterDuplex = PrinterDuplex.Horizontal
                                        End If

                                    Catch ex As Exception
                                    End Try

                                    ' A printer is set only when PrintName is not blank. Otherwise
                                    ' the report keeps whatever printer it already has.
                                    If PrintName.Trim <> String.Empty Then
                                        printerName = CStr(IIf(Not ComprobanteInfo.IsEspecial, PrintName.Trim, PrintNameAux.Trim()))

                                        CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("PrintingDocumentPrinter"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString()), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))
                                        ' A printer named by the print rule replaces PrintName,
                                        ' but only for normal invoices. Special invoices always go
                                        ' to PrintNameAux. The rule is stored on the invoice only
                                        ' in this case.
                                        If rulerInfo IsNot Nothing AndAlso rulerInfo.PrinterName.Trim() <> String.Empty Then
                                            printerName = CStr(IIf(Not ComprobanteInfo.IsEspecial, rulerInfo.PrinterName.Trim(), PrintNameAux.Trim()))
                                            ComprobanteInfo.PrintRule = rulerInfo
                                        End If
                                        CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("PrintingDocumentPrinterNameSet"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString(), printerName), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))
                                        CrReportDocument.PrintOptions.PrinterName = printerName
                                    End If
                                    CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("PrintCopies"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString(), ComprobanteInfo.Impresiones), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))

                                    Try
                                        ' Each pass prints one copy, so Impresiones of 3 gives
                                        ' three print jobs, and zero or less prints nothing. A
                                        ' failure stops the remaining copies and is logged, not
                                        ' raised.
                                        For i As Integer = 1 To ComprobanteInfo.Impresiones
                                            CrReportDocument.PrintToPrinter(1, False, 0, 0)
                                        Next
                                    Catch printEx As Exception
                                        CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("PrintingDocumentPrinterError"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString(), printEx.Message), Resources.GetString("infoType"), EventLogEntryType.Error, Resources.GetString("AppName"))
                                    End Try

                                End If
                                ' The placeholders are replaced in place on the template object,
                                ' after printing and before the send. They run even when
                                ' SendToMail is False.
                                mailTemplateInfo.Subject = ReplaceVariables(dsReportDatasource, mailTemplateInfo.Subject)

                                mailTemplateInfo.Body = ReplaceVariables(dsReportDatasource, mailTemplateInfo.Body)
                                CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("MailSend"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString()), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))

                                If SendToMail Then
                                    Try

                                        ' The general configuration is reloaded into the shared
                                        ' gGeneralConfig just before sending. SeEnviaCC is
                                        ' therefore read fresh, and the reloaded object is what
                                        ' later calls see.
                                        gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                                        'Validar si se copian o no los que van al CC
                                        If gGeneralConfig.SeEnviaCC = True Then

                                            ' When CC is enabled, the first valid address is the
                                            ' recipient and the others are copied. "a;b;c" goes to
                                            ' a with b and c in CC.
                                            CLS_Email.SendEmailMessage(clientConfig.SmtpServer, clientConfig.SmtpPort, clientConfig.SmtpLogin, clientConfig.SmtpPass, mailTemplateInfo.Email,
                                                                       mailTemplateInfo.DisplayName, receivers, mailTemplateInfo.Subject, mailTemplateInfo.Body, False, True,
                                                                       listAdjuntos, clientConfig.SmtpSSL, arrListCC)
                                        Else
                                            ' When CC is disabled, the copied addresses join the
                                            ' direct recipients instead, so "a;b;c" goes to a, b
                                            ' and c with no CC.
                                            For Each arrCC In arrListCC
                                                receivers.Add(arrCC)
                                            Next
                                            CLS_Email.SendEmailMessage(clientConfig.SmtpServer, clientConfig.SmtpPort, clientConfig.SmtpLogin, clientConfig.SmtpPass, mailTemplateInfo.Email,
                                            mailTemplateInfo.DisplayName, receivers, mailTemplateInfo.Subject, mailTemplateInfo.Body, False, True,
                                            listAdjuntos, clientConfig.SmtpSSL)
                                        End If

                                        CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("MailSendSuccessfull"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString()), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))
                                        ' The sent flag and the stored status change only after
                                        ' the send returns without error.
                                        ComprobanteInfo.IsSent = True
                                        SetStatusEnvio(ComprobanteInfo)

                                    Catch senEx As Exception

                                        ' A send failure is only logged, and only when the invoice
                                        ' has an address. The method still continues to the copy
                                        ' step and reports overall success.
                                        If ComprobanteInfo.Email <> String.Empty Then
                                            CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("MailSendError"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.Email, senEx.Message), Resources.GetString("errorType"), EventLogEntryType.Error, Resources.GetString("AppName"))
                                        End If

                                    End Try

                                End If

                                CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("CopyFileToFinalDestiny"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString()), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))
                                Try

                                    ' This choice uses the configured gSystemConfig.ImportProcess,
                                    ' not the ProcesoImportacion argument, so it can differ from
                                    ' the branch that built directoryName.
                                    If gSystemConfig.ImportProcess <> CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak AndAlso gSystemConfig.ImportProcess <> CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak Then
                                        ' Argument {1} has no placeholder and is ignored. The
                                        ' folder becomes
                                        ' Xml_Selado\yyyy\MM\<NumeroControl>_<Serie><Folio>, so
                                        ' month 3, control 7, series "A" and folio 15 give
                                        ' ...\0003... no: ...\03\7_A15 under the year folder.
                                        printerFilePath = String.Format("{0}\Xml_Selado\{2}\{3}\{4}_{5}{6}", mod_path_(gSystemConfig.OutputDirectory), "Facturak", Format(Year(ComprobanteInfo.InvoiceDate), "0000"), Format(Month(ComprobanteInfo.InvoiceDate), "00"), ComprobanteInfo.NumeroControl, serieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber.ToString().Trim())

                                        If Not Directory.Exists(printerFilePath) Then
                                            Directory.CreateDirectory(printerFilePath)
                                        End If

                                    ElseIf gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak Then
                                        printerFilePath = String.Format("{0}\Xml_Sellado\{1}", mod_path_(gSystemConfig.OutputDirectory), "Facturak")

                                        If Not Directory.Exists(printerFilePath) Then
                                            Directory.CreateDirectory(printerFilePath)
                                        End If


                                    Else
                                        printerFilePath = String.Format("{0}\Xml_Sellado", mod_path_(gSystemConfig.OutputDirectory))

                                        If Not Directory.Exists(printerFilePath) Then
                                            Directory.CreateDirectory(printerFilePath)
                                        End If
                                    End If

                                    ' The copy takes its file name from
                                    ' GetComprobanteOutputFileName, which can differ from the base
                                    ' name used for saving and exporting.
                                    Dim fileName2 = comprobanteBAL.GetComprobanteOutputFileName(ComprobanteInfo)

                                    printerFilePath = String.Format("{0}\{1}", printerFilePath, fileName2)

                                    ' Both copies overwrite at the destination. Any failure, such
                                    ' as a missing PDF, is swallowed, and the invoice still counts
                                    ' as processed.
                                    FileCopy(String.Format("{0}.xml", filename), String.Concat(printerFilePath.Trim(), ".xml"))
                                    FileCopy(String.Format("{0}.pdf", filename), String.Concat(printerFilePath.Trim(), ".pdf"))
                                Catch copyEx As Exception
                                End Try

                                ' Jumps past the error branches below. This is the only way the
                                ' success log is reached.
                                GoTo FinalProcess
                            End If

                            ' Reached only when the report data set is null or has no tables. The
                            ' file has already been saved by this point, but no PDF exists.
                            If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                Dim filesGenericDAO = New DataLayer.Interfaces.CLS_FilesGenericDAO(ConnectionString)
                                filesGenericDAO.CreateFileCodTerra(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "Facturak-TRB", String.Format("{0}|{1}", "Fallo el envio de ComprobanteBAL : ", Resources.GetString("ReportDataSourceEmpty")), ComprobanteInfo.FechaTimbrado.ToString("yyyy-MM-dd HH:mm:ss"))
                            End If

                            Throw New Exception(Resources.GetString("ReportDataSourceEmpty"))
                        Else

                            ' This branch rejects a series whose BookId is zero or below. It
                            ' raises with the NoMailTemplateException text.
                            If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                                Dim filesGenericDAO = New DataLayer.Interfaces.CLS_FilesGenericDAO(ConnectionString)
                                filesGenericDAO.CreateFileCodTerra(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "Facturak-TRB", String.Format("{0}|{1}", "Fallo el envio de ComprobanteBAL : ", Resources.GetString("NoMailTemplateException")), ComprobanteInfo.FechaTimbrado.ToString("yyyy-MM-dd HH:mm:ss"))
                            End If

                            Throw New Exception(Resources.GetString("NoMailTemplateException"))
                        End If
                    Else
                        ' No SMTP server is configured, so nothing has been written yet.
                        If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                            Dim filesGenericDAO = New DataLayer.Interfaces.CLS_FilesGenericDAO(ConnectionString)
                            filesGenericDAO.CreateFileCodTerra(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "Facturak-TRB", String.Format("{0}|{1}", Resources.GetString("SmtpFailurePrefix"), Resources.GetString("SmtpServerNotConfigured")), ComprobanteInfo.FechaTimbrado.ToString("yyyy-MM-dd HH:mm:ss"))
                        End If

                        Throw New Exception(Resources.GetString("SmtpServerNotConfiguredException"))
                    End If
                Else
                    ' Neither a rule nor the document type produced a mail template.
                    If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                        Dim filesGenericDAO = New DataLayer.Interfaces.CLS_FilesGenericDAO(ConnectionString)
                        filesGenericDAO.CreateFileCodTerra(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "Facturak-TRB", String.Format("{0}|{1}", "Fallo el envio de ComprobanteBAL : ", Resources.GetString("MailTemplateNotFound")), ComprobanteInfo.FechaTimbrado.ToString("yyyy-MM-dd HH:mm:ss"))
                    End If

                    Throw New Exception(Resources.GetString("MailTemplateNotFound"))
                End If
' Reached only through the GoTo after the copy step.
FinalProcess:
                CLS_EventLog.WriteToEventLog(String.Format(Resources.GetString("SendByMailSuccessfull"), ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber.ToString()), Resources.GetString("infoType"), EventLogEntryType.Information, Resources.GetString("AppName"))

            Catch Ex As Exception

                ' In the DraroTro_To_Facturak process, every failure is also written to the status
                ' file. Failures raised in the branches below the success path have already
                ' written their own record, and they pass through here as well. Exception type
                ' prefixes and the word "devolvió" are removed so that only the message text
                ' remains.
                If ProcesoImportacion = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString Then
                    Dim filesGenericDAO = New DataLayer.Interfaces.CLS_FilesGenericDAO(ConnectionString)
                    ' The message is reduced to plain text before being stored after the fixed
                    ' prefix, in the same "prefix|message" shape the other status records use.
                    filesGenericDAO.CreateFileCodTerra(FacturakFileNameTXT_A, ComprobanteInfo.UUID, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, "Facturak-TRB", String.Format("{0}|{1}", "Fallo el envio de ComprobanteBAL : ", Ex.Message.Replace("System.Exception: ", String.Empty).Replace("System.Data.SqlClient.SqlException: ", String.Empty).Replace("devolvió", String.Empty)), ComprobanteInfo.FechaTimbrado.ToString("yyyy-MM-dd HH:mm:ss"))
                End If

                ' The report is released before the exception propagates to the caller.
                If CrReportDocument IsNot Nothing Then
                    CrReportDocument.Close()
                    CrReportDocument.Dispose()
                End If
                Throw Ex
            Finally
                ' Runs on both success and failure, so the loaded report and its engine resources
                ' are released whichever path was taken.
                If CrReportDocument IsNot Nothing Then
                    CrReportDocument.Close()
                    CrReportDocument.Dispose()
                End If
                If objRptDOC_Opt IsNot Nothing Then
                    objRptDOC_Opt = Nothing
                End If
            End Try

            Return equeue
        End Function

#End Region
#End Region

    End Class

End Namespace
