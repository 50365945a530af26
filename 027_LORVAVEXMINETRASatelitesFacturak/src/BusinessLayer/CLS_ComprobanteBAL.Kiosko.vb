' Emails an issued invoice record with generated attachments, renders its printed form to a PDF
' file, fills mail-template placeholders from the invoice data and strips characters from file
' names. SendByMail_Kiosko loads the series and the report DataSet, picks a mail template, then
' writes the XML, the invoice PDF and an optional extra Crystal report into
' gSystemConfig.TempDirectory. It then sends everything by SMTP or through a web service, marks
' the record as sent and deletes the temporary XML and PDF files. CreatePDF follows the same
' series, DataSet, template and QR-parameter steps to write one PDF to a caller-given folder. The
' methods rely on the instance ConnectionString and on gSystemConfig.TempDirectory ending with a
' path separator, because it is joined to file names by plain concatenation.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Enums
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.AccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Xml.Serialization
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports ClosedXML.Excel
Imports SpreadsheetGear
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.Windows.Forms

Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL

#Region " Work Flow "
    ''' <summary>
    ''' Returns 1 only when the mail has gone out and the record is marked as sent; every other
    ''' outcome ends in an exception whose Spanish message names the missing setting or the failed
    ''' step. PDFfileAttach skips rendering when it is not Nothing, and ConnectionInfo selects which
    ''' LoadQRCodeParameters overload is used.
    ''' </summary>
    Public Function SendByMail_Kiosko(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal GeneralCfg As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo, ByVal PrintTemplateInfo As CLS_PrintTemplateInfo, ByVal ConnectionInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo, ByVal PDFfileAttach As String) As Integer
        Dim SerieInfo As CLS_SerieInfo
        Dim ReportDocumentHTML As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim dsInvoiceData As DataSet = Nothing
        Dim strAttachment As String
        strAttachment = String.Empty
        Dim ExportOpts As DiskFileDestinationOptions
        Dim ListOfFiles As List(Of String)
        Dim ReportBALLocal As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim CollectionReportVariables As Hashtable

        Dim EmailRulerBAL As New CLS_EmailRulerBAL()
        Dim MailTemplateInfo As CLS_MailTemplateInfo
        Dim MailTemplateBAL As CLS_MailTemplateBAL

        Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
        Try

            ' The series is needed three times: for the BookId check, as the first part of the
            ' attachment file name, and as input to GetReportDataSource.
            SerieInfo = New CLS_SerieBAL() With {.ConnectionString = ConnectionString}.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

            ' The same DataSet feeds the Crystal PDF, the custom template ruler and the
            ' placeholder substitution in the subject and body.
            dsInvoiceData = GetReportDataSource(ComprobanteInfo, SerieInfo)

            MailTemplateBAL = New CLS_MailTemplateBAL()
            MailTemplateBAL.ConnectionString = ConnectionString

            TipoComprobanteInfo = New CLS_TipoComprobanteBAL() With {.ConnectionString = ConnectionString}.GetTipoComprobante(ComprobanteInfo.OperationType)
            ' Ruler Customizado

            MailTemplateInfo = EmailRulerBAL.GetMailTemplateRuler(ComprobanteInfo, SerieInfo, dsInvoiceData)
            ' A template chosen by the custom ruler for this invoice takes priority, and the
            ' template configured for the document type is only a fallback.
            If MailTemplateInfo Is Nothing Then
                MailTemplateInfo = MailTemplateBAL.GetMailTemplateByTipoComprobante(TipoComprobanteInfo)
            End If

            ' The template's Email is the sender address, so it must be present and valid before
            ' any file is produced. If it is not, the exception at the end of this If is thrown.
            If MailTemplateInfo IsNot Nothing AndAlso
                        Not String.IsNullOrEmpty(MailTemplateInfo.Email) AndAlso
                        CLS_Email.IsValidEmailAddress(MailTemplateInfo.Email) Then
                Dim EstuderConnectionString As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString
                Dim ClientConfiguration As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration() With {.ConnectionString = EstuderConnectionString}
                ' Callers may pass Nothing, and the client configuration is then read from the
                ' Estuder database. Its SMTP settings are used by both send paths.
                If GeneralCfg Is Nothing Then
                    GeneralCfg = ClientConfiguration.GetConfig
                End If

                ' SMTP settings are required even when the template sends through the web service,
                ' because that call also receives the server, port and credentials.
                If Not String.IsNullOrEmpty(GeneralCfg.SmtpServer) Then

                    ' A series without a book (BookId of zero or less) stops here, before any file
                    ' is written.
                    If SerieInfo.BookId > 0 Then

                        ListOfFiles = New List(Of String)()
                        ' Base path shared by the XML and PDF files, which differ only by
                        ' extension. For example, TempDirectory "C:\Tmp\", serie " A " and folio
                        ' 15 give "C:\Tmp\A_15_" followed by the eight-digit day, month and year.
                        strAttachment = String.Format("{0}{1}_{2}_{3}", gSystemConfig.TempDirectory, SerieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber, Format(Now, "ddMMyyyy"))

                        ' The temp directory is created only on this branch. The list entry
                        ' assumes that SaveToFile writes the base path plus ".xml", which is also
                        ' the name the cleanup and the web-service branch use.
                        If MailTemplateInfo.SendXmlFile Then
                            If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                                Directory.CreateDirectory(gSystemConfig.TempDirectory)
                            End If
                            ' Save XMLFile
                            If ComprobanteInfo IsNot Nothing Then
                                SaveToFile(ComprobanteInfo, strAttachment)
                                ListOfFiles.Add(String.Format("{0}.xml", strAttachment))
                            Else
                                Throw New Exception("No se ha generado el comprobante Favor de volver a Emitir.")
                            End If
                        End If
                        If MailTemplateInfo.SendPdfFile Then

                            ' Any non-Nothing value, even an empty string, is attached as given
                            ' and nothing is rendered. In that case no strAttachment.pdf is
                            ' produced here.
                            If PDFfileAttach IsNot Nothing Then
                                ListOfFiles.Add(PDFfileAttach)
                            ElseIf dsInvoiceData IsNot Nothing AndAlso dsInvoiceData.Tables.Count > 0 Then

                                Dim RdlcFilePath As String
                                If PrintTemplateInfo IsNot Nothing Then
                                    Dim PrintTemplateBAL As New CLS_PrintTemplateBAL()
                                    ' The looked-up template name is appended to the temp
                                    ' directory, so the published .rpt is expected to sit there.
                                    RdlcFilePath = gSystemConfig.TempDirectory & PrintTemplateBAL.LookForRPTPublished(PrintTemplateInfo)
                                Else
                                    RdlcFilePath = gSystemConfig.TempDirectory & LookForRPTPublished(ComprobanteInfo)
                                End If

                                ReportDocumentHTML.Load(RdlcFilePath)
                                ReportDocumentHTML.SetDataSource(dsInvoiceData)

                                Dim ComprobanteBAL As New CLS_ComprobanteBAL() With {.ConnectionString = ConnectionString}

                                ' The two overloads differ only in whether an explicit database
                                ' connection is passed for loading the QR parameters.
                                If ConnectionInfo IsNot Nothing Then
                                    ComprobanteBAL.LoadQRCodeParameters(ReportDocumentHTML, ComprobanteInfo, ConnectionInfo)
                                Else
                                    ComprobanteBAL.LoadQRCodeParameters(ReportDocumentHTML, ComprobanteInfo)
                                End If

                                ExportOpts = New DiskFileDestinationOptions()

                                ExportOpts.DiskFileName = String.Format("{0}.pdf", strAttachment)
                                ReportDocumentHTML.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                ReportDocumentHTML.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                ReportDocumentHTML.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                                ' The format is assigned twice, and the PortableDocFormat value
                                ' set last is the one in effect when Export runs.
                                ReportDocumentHTML.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat

                                ReportDocumentHTML.ExportOptions.DestinationOptions = ExportOpts

                                ' Export writes the document to ExportOpts.DiskFileName, which is
                                ' the base path plus ".pdf".
                                ReportDocumentHTML.Export()

                                ListOfFiles.Add(String.Format("{0}.pdf", strAttachment))

                                ExportOpts = Nothing
                                Dim QRCodeBAL As New CLS_QRCodeBAL() With {.ConnectionString = ConnectionString}
                                ' The comprobante's QR code is deleted through CLS_QRCodeBAL only
                                ' after the export that used it has finished.
                                QRCodeBAL.DeleteQRCode(ComprobanteInfo)

                            Else
                                ' Reached when no PDF path was supplied and the DataSet is Nothing
                                ' or has no tables.
                                Throw New Exception("No se ha generado Representación Impresa del Comprobante.")

                            End If
                        End If
                        ' A positive SendIdReport adds one more PDF. It is built from a stored
                        ' report definition whose stored procedure is filtered by NumeroControl.
                        If MailTemplateInfo.SendIdReport > 0 Then
                            ReportBALLocal = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL()
                            Dim ReportInfoLocal As New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo()

                            ReportInfoLocal = ReportBALLocal.GetReport(MailTemplateInfo.SendIdReport)

                            CollectionReportVariables = New Hashtable()

                            ' The key "NumeroControl" is the variable name passed to the stored
                            ' procedure and to LoadRPT.
                            CollectionReportVariables.Add("NumeroControl", ComprobanteInfo.NumeroControl.ToString().Trim())
                            Dim dtReportData As DataTable = Nothing
                            dtReportData = ReportBALLocal.GetReportTableFromStoredProcedure(ReportInfoLocal, CollectionReportVariables)
                            ' The extra report is attached only if the procedure returned at least
                            ' one row and the report is a Crystal report. Otherwise it is silently
                            ' skipped.
                            If dtReportData IsNot Nothing AndAlso dtReportData.Rows.Count > 0 AndAlso
                                ReportBALLocal.IsCrystalReport(MailTemplateInfo.SendIdReport) Then
                                Dim RPTFilePath As String = ReportBALLocal.GetRPTFilePath(Application.StartupPath, MailTemplateInfo.SendIdReport)
                                If RPTFilePath IsNot Nothing AndAlso RPTFilePath.Trim() <> String.Empty Then
                                    Dim TempReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument
                                    ' LoadRPT returns the document used from here on.
                                    TempReportDocument = CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL.LoadRPT(RPTFilePath, CollectionReportVariables)
                                    ' The Finally block closes and disposes the loaded document
                                    ' even when export fails, and the failure still propagates to
                                    ' the outer Catch.
                                    Try

                                    ' This file name has no date part, so resending the same
                                    ' NumeroControl overwrites the earlier file.
                                    Dim FileDirectory As String = gSystemConfig.TempDirectory & String.Format("ReporteVentasDiarias_{0}.pdf", ComprobanteInfo.NumeroControl.ToString().Trim())

                                    ExportOpts = New DiskFileDestinationOptions With {.DiskFileName = FileDirectory}
                                    TempReportDocument.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                                    TempReportDocument.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                                    TempReportDocument.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                                    TempReportDocument.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                                    TempReportDocument.ExportOptions.DestinationOptions = ExportOpts
                                    TempReportDocument.Export()

                                    ListOfFiles.Add(String.Format("{0}", FileDirectory))

                                    Finally
                                        TempReportDocument.Close()
                                        TempReportDocument.Dispose()
                                    End Try
                                    ExportOpts = Nothing

                                End If

                            End If

                        End If

                        Dim listOfReceivers As New List(Of String)
                        Dim listOfEmails As String() = ComprobanteInfo.Email.Split(";"c)
                        If listOfEmails IsNot Nothing AndAlso listOfEmails.Length > 0 Then
                            For Each EmailAddress In listOfEmails
                                If CLS_Email.IsValidEmailAddress(EmailAddress.Trim()) Then
                                    listOfReceivers.Add(EmailAddress.Trim())
                                End If
                            Next
                        End If

                        ' Placeholders of the form @@Table.Column@@ are replaced with first-row
                        ' values from the invoice DataSet before either send path reads Subject or
                        ' Body.
                        MailTemplateInfo.Subject = ReplaceVariables(dsInvoiceData, MailTemplateInfo.Subject)
                        MailTemplateInfo.Body = ReplaceVariables(dsInvoiceData, MailTemplateInfo.Body)

                        Try
                            ' The SMTP path attaches every collected file. The web-service path
                            ' sends exactly one XML string and one PDF byte array, ignoring the
                            ' extra report.
                            If MailTemplateInfo.SendByWebService = False Then

                                CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer,
                                                   GeneralCfg.SmtpPort,
                                                   GeneralCfg.SmtpLogin,
                                                   GeneralCfg.SmtpPass,
                                                   MailTemplateInfo.Email,
                                                   MailTemplateInfo.DisplayName,
                                                   listOfReceivers,
                                                   MailTemplateInfo.Subject,
                                                   String.Format("{0}<br>{1}<br><br><br>{2}", MailTemplateInfo.Body, GeneralCfg.ClientName, GeneralCfg.AdministratorEmail),
                                                   False,
                                                   True,
                                                   ListOfFiles,
                                                   GeneralCfg.SmtpSSL)
                            Else
                                ' Toma String del XML File
                                Dim ToolService As New MinetraToolService.Service1
                                ' InStrRev returns the 1-based position of the last backslash, and
                                ' used as a 0-based Substring start it keeps only the name after
                                ' it. For example, "C:\Tmp\A_15_x" gives 7, and the result is
                                ' "A_15_x".
                                Dim XmlFileName As String = strAttachment.Substring(InStrRev(strAttachment, "\"))
                                ' This call reads strAttachment.xml and strAttachment.pdf from
                                ' disk rather than ListOfFiles, so both files must have been
                                ' written by the steps above.
                                ToolService.SendInvoiceEmail(GeneralCfg.SmtpServer,
                                                               GeneralCfg.SmtpPort,
                                                               GeneralCfg.SmtpLogin,
                                                               GeneralCfg.SmtpPass,
                                                               MailTemplateInfo.Email,
                                                               MailTemplateInfo.DisplayName,
                                                               MailTemplateInfo.Subject,
                                                               MailTemplateInfo.Body & "<br>" & GeneralCfg.ClientName & "<br><br><br>" & GeneralCfg.AdministratorEmail,
                                                               listOfReceivers.ToArray(),
                                                               CLS_Xml.GetXMLString(String.Format("{0}.xml", strAttachment), String.Empty),
                                                               String.Format("{0}.xml", XmlFileName), CLS_FileAccess.GetFileAsByteArray(String.Format("{0}.pdf", strAttachment)),
                                                               String.Format("{0}.pdf", XmlFileName))
                            End If
                        Catch ex As Exception
                            ' Any send failure is rethrown with a message stating that the invoice
                            ' itself was generated. The inner exception's message is appended when
                            ' one exists.
                            If ex.InnerException Is Nothing Then
                                Throw New Exception(String.Format("El comprobante se generó correctamente, pero al momento de enviar el formato representación PDF el comprobante, se generó una excepción<br>ERROR: {0}", ex.Message))
                            Else
                                Throw New Exception(String.Format("El comprobante se generó correctamente, pero al momento de enviar el formato representación PDF el comprobante, se generó una excepción<br>ERROR: {0}<br>ORIGEN: {1}", ex.Message, ex.InnerException.Message))
                            End If
                        End Try

                        ' These two steps run only if no send exception was thrown, so a failed
                        ' send leaves IsSent unchanged in the stored status.
                        ComprobanteInfo.IsSent = True
                        SetStatusEnvio(ComprobanteInfo)

                        ' Only the two files built from strAttachment are deleted. A
                        ' caller-supplied PDF and the extra report file are not touched, and
                        ' errors while deleting are ignored.
                        Try
                            ' Si se Enviaron , borrar Archivos
                            If File.Exists(String.Format("{0}.xml", strAttachment)) Then
                                File.Delete(strAttachment & ".xml")
                            End If

                            If File.Exists(String.Format("{0}.pdf", strAttachment)) Then
                                File.Delete(strAttachment & ".pdf")
                            End If

                        Catch ex As Exception
                            'no importa si no se puede borrar
                        End Try

                        ' The single success value, since every failure path above throws.
                        Return 1

                    Else
                        Throw New Exception("No se puede enviar el comprobante, la serie no tiene un libro asignado.")
                    End If

                Else
                    Throw New Exception("No se ha configurado el servidor SMTP para el envío de correos.")
                End If
            Else
                Throw New Exception("No se ha configurado una cuenta de correo válida para el envío del comprobante.")
            End If
        Catch ex As Exception
            ' The Crystal document is released before the exception propagates, so the loaded
            ' report file is not held open after a failure.
            If ReportDocumentHTML IsNot Nothing Then

                ReportDocumentHTML.Close()
                ReportDocumentHTML.Dispose()
            End If

            Throw ex

        Finally
            If ReportDocumentHTML IsNot Nothing Then

                ReportDocumentHTML.Close()
                ReportDocumentHTML.Dispose()
            End If
        End Try

    End Function

#End Region

#Region " PDF "
    ''' <summary>
    ''' Writes the invoice's printed form to OutPath and returns the full .pdf path, or an empty
    ''' string if Id or OperationBookId is not positive or any step throws. OutPath is concatenated
    ''' directly, so it needs a trailing separator.
    ''' </summary>
    Public Function CreatePDF(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Comprobante As Boolean, ByVal OutPath As String)
        Dim SerieInfo As CLS_SerieInfo
        Dim ReportDocumentHTML As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        Dim ExportOpts As DiskFileDestinationOptions
        Dim RdlcFilePath As String
        Dim strAttachment As String
        Dim dsInvoiceData As DataSet = Nothing

        Try
            strAttachment = String.Empty
            ' Both IDs must be positive. Otherwise nothing is rendered, strAttachment stays empty
            ' and the method returns an empty string.
            If ComprobanteInfo.Id > 0 Then
                If ComprobanteInfo.OperationBookId > 0 Then

                    Dim BookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                    Dim FileFieldAttachmentBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                    ' Lookups here use a new instance bound to the global system connection string
                    ' instead of this instance's ConnectionString.
                    Dim ComprobanteBAL As New CLS_ComprobanteBAL() With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString}

                    ' A print rule for the comprobante, when one exists, supplies the report
                    ' template. Otherwise the template is looked up from the comprobante itself.
                    Dim PrintTemplateInfo As CLS_PrintTemplateInfo = ComprobanteBAL.GetComprobantePrintRule(ComprobanteInfo)

                    Dim ClientConfiguration As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
                    Dim ClientConfig = ClientConfiguration.GetConfig()
                    ReportDocumentHTML = New CrystalDecisions.CrystalReports.Engine.ReportDocument

                    SerieInfo = New CLS_SerieBAL() With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString}.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                    dsInvoiceData = ComprobanteBAL.GetReportDataSource(ComprobanteInfo, SerieInfo)

                    If PrintTemplateInfo IsNot Nothing Then
                        Dim PrintTemplateBAL As New CLS_PrintTemplateBAL()
                        RdlcFilePath = gSystemConfig.TempDirectory & PrintTemplateBAL.LookForRPTPublished(PrintTemplateInfo)
                    Else
                        RdlcFilePath = gSystemConfig.TempDirectory & ComprobanteBAL.LookForRPTPublished(ComprobanteInfo)
                    End If

                    ReportDocumentHTML.Load(RdlcFilePath)
                    ReportDocumentHTML.SetDataSource(dsInvoiceData)

                    ' Only the overload without ConnectionInfo is used here, and unlike the mail
                    ' path the QR code is not deleted after export.
                    ComprobanteBAL.LoadQRCodeParameters(ReportDocumentHTML, ComprobanteInfo)

                    ' Same naming scheme as the mail attachment, based on OutPath instead of the
                    ' temp directory. For example, OutPath "D:\Out\", serie "A" and folio 15 give
                    ' "D:\Out\A_15_" plus the date digits.
                    strAttachment = String.Format("{0}{1}_{2}_{3}", OutPath, SerieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber, Format(Now, "ddMMyyyy"))
                    ExportOpts = New DiskFileDestinationOptions()

                    ExportOpts.DiskFileName = String.Format("{0}.pdf", strAttachment)
                    ReportDocumentHTML.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                    ReportDocumentHTML.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows
                    ReportDocumentHTML.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions
                    ReportDocumentHTML.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                    ReportDocumentHTML.ExportOptions.DestinationOptions = ExportOpts
                    ReportDocumentHTML.Export()

                End If
            End If
            ' strAttachment is set only after all lookups have succeeded, so a non-empty result
            ' means the export ran.
            Return If(strAttachment <> String.Empty, String.Format("{0}.pdf", strAttachment), String.Empty)
        Catch ex As Exception
            ' Every exception is turned into an empty result, so callers cannot tell a failure
            ' from the ID checks failing.
            Return String.Empty
        Finally
            If ReportDocumentHTML IsNot Nothing Then
                ReportDocumentHTML.Close()
                ReportDocumentHTML.Dispose()
            End If
        End Try

    End Function
#End Region

    Public Function ReplaceVariables(dsInvoiceData As DataSet, StringVariable As String) As String
        Try
            If dsInvoiceData IsNot Nothing Then
                If dsInvoiceData.Tables.Count > 0 Then
                    For Each table As DataTable In dsInvoiceData.Tables
                        For Each column As DataColumn In table.Columns
                            If table IsNot Nothing Then
                                ' Tables without rows are skipped, so their placeholders stay in
                                ' the text as written.
                                If table.Rows.Count > 0 Then
                                    Dim VariableToSearch As String = String.Format("@@{0}.{1}@@", table.TableName.ToString(), column.ColumnName.ToString())
                                    Dim ValueOfVariableToSearch As String = table.Rows(0)(column.ColumnName).ToString()
                                    StringVariable = StringVariable.Replace(VariableToSearch.ToString.Trim(), ValueOfVariableToSearch.ToString())
                                End If
                            End If
                        Next
                    Next
                End If
            End If
            Return StringVariable
        Catch ex As Exception
            Dim messageErr As String = String.Format("ERROR: ({0})", ex.Message)
            Console.WriteLine(messageErr)
            Throw New Exception(messageErr)
        End Try
    End Function
    ''' <summary>
    ''' Removes each listed character, including every dot, so extensions are lost as well. For
    ''' example, "Fact. 12/3.pdf" becomes "Fact 123pdf". A Nothing name throws and is rethrown as
    ''' "ERROR: (message)" after being written to the console.
    ''' </summary>
    Public Function DeleteCharactersFromFile(FileName As String) As String
        Try
            FileName = FileName.Replace("/", String.Empty)
            FileName = FileName.Replace(".", String.Empty)
            FileName = FileName.Replace("~", String.Empty)
            FileName = FileName.Replace("'", String.Empty)
            FileName = FileName.Replace(",", String.Empty)
            FileName = FileName.Replace(";", String.Empty)
            FileName = FileName.Replace("%", String.Empty)
            FileName = FileName.Replace("&", String.Empty)
            FileName = FileName.Replace("\", String.Empty)
            FileName = FileName.Replace("#", String.Empty)
            FileName = FileName.Replace("^", String.Empty)
            FileName = FileName.Replace("*", String.Empty)
            FileName = FileName.Replace(":", String.Empty)
            FileName = FileName.Replace("?", String.Empty)
            FileName = FileName.Replace("|", String.Empty)
            Return FileName
        Catch ex As Exception
            Dim messageErr As String = String.Format("ERROR: ({0})", ex.Message)
            Console.WriteLine(messageErr)
            Throw New Exception(messageErr)
        End Try
    End Function

    ''' <summary>
    ''' Forwards to the three-argument SendByMailEx overload, passing Nothing as the third argument.
    ''' </summary>
    Public Overridable Overloads Function SendByMailEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal RptDefault As DevExpress.XtraReports.UI.XtraReport) As Integer
        Return SendByMailEx(ComprobanteInfo, RptDefault, Nothing)
    End Function

End Class
End Namespace
