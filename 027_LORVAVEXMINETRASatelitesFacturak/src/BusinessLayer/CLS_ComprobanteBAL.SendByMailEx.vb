' Sends a CFDI invoice by email, writes a monthly pipe-delimited invoice listing, saves invoice
' and cancellation-acknowledgement XML to disk, and checks whether an invoice is already stored.
' SendByMailEx drives the mail flow: it picks a mail template, writes the XML and PDF attachments
' to the temp directory, splits the recipient list, and sends through Outlook, SendGrid, plain
' SMTP or a web service. After a send it marks the invoice as sent and deletes the temp files.
' SaveToFile and SaveAcuseCancelacionToFile write the attachments, and the ExisteComprobante
' overloads set ComprobanteInfo.Id from what the DAO finds.
Option Strict Off
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Constants
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataTypes
Imports LORVAVEX.MINETRA.CoreFoundation.PDF.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.IO
Imports System.Text
Imports LorvavexOCR
Imports LorvavexPdfReader
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.EntityObjects
Imports System.ServiceModel


Namespace BusinessLayer


    Partial Public Class CLS_ComprobanteBAL

        Private mEsSolicitudCancelacion As Boolean

        Private mConnectionString As String


        ''' <summary>
        ''' Returns 1 when the mail goes out; every failure path throws instead of returning a code.
        ''' It needs a template, a configured SMTP server and a serie tied to a book (BookId &gt;
        ''' 0), checked in that order. The three final Else branches throw the matching messages.
        ''' </summary>
        Public Overridable Overloads Function SendByMailEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo, _
                                                 ByVal RptDefault As DevExpress.XtraReports.UI.XtraReport, _
                                                 ByVal PrintTemplateInfo As CLS_PrintTemplateInfo) As Integer
            Try
                ' Replaces the instance DAO with a fresh one before any data access in this call.
                Me.m_ComprobanteDAO = New CLS_ComprobanteDAO
                Dim MailTemplateBAL As New CLS_MailTemplateBAL
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim MailTemplateRulerBAL As New CLS_EmailRulerBAL
                Dim SerieBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
                Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                ' This data set feeds template-rule selection, the PDF size check and placeholder
                ' replacement in the subject and body.
                Dim rptDataSource As DataSet = GetReportDataSource(ComprobanteInfo, SerieInfo)
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                Dim MailTemplateInfo As EntityObjects.CLS_MailTemplateInfo

                ' A cancellation request ignores the template rules and uses the fixed
                ' "EnvioACUSECANCELACION" email template. It forces both PDF and XML attachments
                ' and the SMTP path, so neither Outlook nor the web service is used.
                If EsSolicitudCancelacion Then
                    Dim EmailTemplate As CLS_EmailTemplateInfo = (New CLS_EmailTemplate).GetEmailTemplate("EnvioACUSECANCELACION")
                    MailTemplateInfo = New EntityObjects.CLS_MailTemplateInfo
                    MailTemplateInfo.Body = EmailTemplate.Body
                    MailTemplateInfo.DisplayName = EmailTemplate.DisplayName
                    MailTemplateInfo.Email = EmailTemplate.EmailSender
                    MailTemplateInfo.Subject = EmailTemplate.Subject
                    MailTemplateInfo.SendPdfFile = True
                    MailTemplateInfo.SendXmlFile = True
                    MailTemplateInfo.SendByWebService = False
                    MailTemplateInfo.SendByOutlook = False
                Else
                    ' Rule-based template first; if no rule matches, falls back to the template
                    ' configured for the invoice type.
                    MailTemplateInfo = MailTemplateRulerBAL.GetMailTemplateRuler(ComprobanteInfo, SerieInfo, rptDataSource)
                    If MailTemplateInfo Is Nothing Then
                        MailTemplateInfo = MailTemplateBAL.GetMailTemplateByTipoComprobante(TipoComprobanteInfo)
                    End If
                End If

                If Not MailTemplateInfo Is Nothing Then
                    ' The SMTP server must be set even when the template sends through Outlook or
                    ' the web service, because this check guards all paths.
                    Dim ClientConfigurationInfo As CLS_EstuderConfigurationInfo = (New CLS_ClientConfiguration).GetConfig
                    If Not String.IsNullOrEmpty(ClientConfigurationInfo.SmtpServer) Then
                        Dim SerieBALConfig As New CLS_SerieBAL
                        ' The serie is read again here through a SerieBAL whose ConnectionString
                        ' is not assigned, unlike the lookup near the top.
                        SerieInfo = SerieBALConfig.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                        Dim aryAttachments As New List(Of String)

                        ' Base path without extension, shared by the XML and PDF attachments and
                        ' the cleanup step. It is the temp directory concatenated directly with
                        ' the trimmed serie, the folio, "-" and a timestamp, so serie "A " with
                        ' folio 15 gives TempDirectory & "A15-" & timestamp.
                        Dim file_name As String = gSystemConfig.TempDirectory + SerieInfo.Serie.Trim + ComprobanteInfo.FolioNumber.ToString + "-" + Format(Now, "YYMMDdHHmmss")
                        Dim AcuseFileName As String = ""
                        If SerieInfo.BookId > 0 Then
                            ' SaveToFile appends ".xml" itself, so the attachment path must add
                            ' the same extension.
                            If MailTemplateInfo.SendXmlFile Then
                                If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                                    Directory.CreateDirectory(gSystemConfig.TempDirectory)
                                End If
                                If Not ComprobanteInfo Is Nothing Then
                                    CLS_ComprobanteBAL.SaveToFile(ComprobanteInfo, file_name)
                                    aryAttachments.Add(String.Format("{0}.xml", file_name))
                                Else
                                    Throw New Exception("El objeto del comprobante no puede ser nulo.")
                                End If
                            End If
                            ' The acknowledgement is attached only when this global flag is on,
                            ' the invoice is cancelled at SAT, and AcuseCancelado has non-blank
                            ' text. Otherwise AcuseFileName is built but no file is written.
                            If gGeneralConfig.IsAutoSendAcuse Then
                                If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                                    Directory.CreateDirectory(gSystemConfig.TempDirectory)
                                End If
                                AcuseFileName = String.Format("{0}{1}_{2}-ACUSECANCELACION_{3}", PROCNASA.Funciones.mod_path_(gSystemConfig.TempDirectory), SerieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber, Format(Now, "YYMMDdHHmmss"))

                                If Not ComprobanteInfo Is Nothing Then
                                    If ComprobanteInfo.isCancelledSAT AndAlso ComprobanteInfo.AcuseCancelado.ToString.Trim <> String.Empty Then
                                        SaveAcuseCancelacionToFile(ComprobanteInfo, AcuseFileName)
                                        aryAttachments.Add(String.Format("{0}.xml", AcuseFileName))
                                    End If
                                Else
                                    Throw New Exception("El objeto del comprobante no puede ser nulo.")
                                End If

                            End If

                            If MailTemplateInfo.SendPdfFile Then
                                ' A PDF is produced only when the report data set has at least one
                                ' table; a missing or empty data set throws rather than sending
                                ' without the PDF.
                                If Not rptDataSource Is Nothing AndAlso rptDataSource.Tables.Count > 0 Then
                                    Dim ReportOutput As String = String.Empty
                                    If Not TipoComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(TipoComprobanteInfo.ReportName) Then
                                        ReportOutput = TipoComprobanteInfo.Report
                                    End If
                                    ' Layout priority: a non-empty PrintTemplateInfo.Report
                                    ' overrides the invoice type's layout. When both are empty,
                                    ' the caller's RptDefault is exported instead.
                                    If Not PrintTemplateInfo Is Nothing AndAlso Not String.IsNullOrEmpty(PrintTemplateInfo.Report) Then
                                        ReportOutput = PrintTemplateInfo.Report
                                    End If
                                    If Not String.IsNullOrEmpty(ReportOutput) Then
                                        ' The layout text is written into a memory stream and
                                        ' rewound to position 0 so XtraReport.FromStream reads it
                                        ' from the start. The Using block disposes the writer and
                                        ' its stream after export.
                                        Using newReportStream As New StreamWriter(New MemoryStream)
                                            newReportStream.Write(ReportOutput)
                                            newReportStream.Flush()
                                            newReportStream.BaseStream.Position = 0
                                            Dim rptToExport As DevExpress.XtraReports.UI.XtraReport = DevExpress.XtraReports.UI.XtraReport.FromStream(newReportStream.BaseStream, True)
                                            ' Cancelled invoices get a "CANCELADA" watermark;
                                            ' otherwise the watermark text is cleared.
                                            rptToExport.Watermark.Text = IIf(ComprobanteInfo.IsCancelled, "CANCELADA", String.Empty)
                                            ' The report reads its XML data from the temp
                                            ' directory, where the invoice XML was just saved.
                                            rptToExport.XmlDataPath = String.Format("{0}", gSystemConfig.TempDirectory)
                                            rptToExport.ExportToPdf(file_name & ".pdf")
                                        End Using
                                    Else
                                        RptDefault.XmlDataPath = String.Format("{0}", gSystemConfig.TempDirectory)
                                        RptDefault.ExportToPdf(String.Format("{0}.pdf", file_name))
                                    End If

                                    aryAttachments.Add(String.Format("{0}.pdf", file_name))
                                Else
                                    Throw New Exception("El objeto DataSourcer del reporte no puede ser nulo.")
                                End If
                            End If

                            '' enviar email 
                            Dim aryToEmails As New List(Of String)
                            Dim ArrEmails As String()
                            ' The invoice's address field may hold several addresses separated by
                            ' ';'. Each one is trimmed and kept only if
                            ' CLS_Email.IsValidEmailAddress accepts it.
                            ArrEmails = ComprobanteInfo.Email.Split(";"c)
                            If Not ArrEmails Is Nothing AndAlso ArrEmails.Length > 0 Then
                                Dim E As String
                                For Each E In ArrEmails
                                    If CLS_Email.IsValidEmailAddress(E.Trim()) Then
                                        aryToEmails.Add(E.Trim())
                                    End If
                                Next
                            End If


                            Dim aryToEmailsSecondly As List(Of String)
                            Dim aryCCEmails As List(Of String)
                            aryToEmailsSecondly = New List(Of String)
                            aryCCEmails = New List(Of String)

                            '' validando si hay mas de un correo: solo el primero le va al destinatario y el resto le va con copia
                            If aryToEmails.Count > 1 Then
                                aryToEmailsSecondly.Add(aryToEmails(0))
                                For i As Integer = 1 To aryToEmails.Count - 1
                                    aryCCEmails.Add(aryToEmails(i))
                                Next
                                aryToEmails.Clear()
                                aryToEmails.Add(aryToEmailsSecondly(0))
                            End If

                            ' Placeholders in the subject and body are filled from the report data
                            ' set before any send path runs. This overwrites the template object's
                            ' text in place.
                            MailTemplateInfo.Subject = ReplaceVariables(rptDataSource, MailTemplateInfo.Subject)
                            MailTemplateInfo.Body = ReplaceVariables(rptDataSource, MailTemplateInfo.Body)

                            Try
                                If Not MailTemplateInfo.SendByWebService Then
                                    If MailTemplateInfo.SendByOutlook Then
                                        CLS_Email.SendEmailByOutlook(MailTemplateInfo.Subject, MailTemplateInfo.Body, aryToEmails, aryCCEmails, aryAttachments)
                                    Else
                                        ' SendGrid is chosen by comparing the lower-cased host
                                        ' name exactly, so any other host, including a SendGrid
                                        ' alias, goes through plain SMTP.
                                        If ClientConfigurationInfo.SmtpServer.ToLower = "smtp.sendgrid.net" Then
                                            CLS_Email.SendEmailBySendGrid(ClientConfigurationInfo.SmtpServer, ClientConfigurationInfo.SmtpPort, ClientConfigurationInfo.SmtpLogin, ClientConfigurationInfo.SmtpPass, MailTemplateInfo.Subject, MailTemplateInfo.Body, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, aryToEmails, aryCCEmails, aryAttachments)
                                        Else
                                            ''Se agrega carga de configuración
                                            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

                                            ' SeEnviaCC decides whether the CC list built above is
                                            ' passed. When it is off, those extra addresses
                                            ' receive nothing. Both calls append the client name
                                            ' and administrator email to the body.
                                            If gGeneralConfig.SeEnviaCC Then
                                                CLS_Email.SendEmailMessage(ClientConfigurationInfo.SmtpServer, ClientConfigurationInfo.SmtpPort, ClientConfigurationInfo.SmtpLogin, ClientConfigurationInfo.SmtpPass, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, aryToEmails, MailTemplateInfo.Subject, String.Format("{0}" & vbCrLf & "Cliente : {1}" & vbCrLf & "Correo del Administrador : {2}", MailTemplateInfo.Body, ClientConfigurationInfo.ClientName, ClientConfigurationInfo.AdministratorEmail), False, True, aryAttachments, ClientConfigurationInfo.SmtpSSL, aryCCEmails)
                                            Else
                                                CLS_Email.SendEmailMessage(ClientConfigurationInfo.SmtpServer, ClientConfigurationInfo.SmtpPort, ClientConfigurationInfo.SmtpLogin, ClientConfigurationInfo.SmtpPass, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, aryToEmails, MailTemplateInfo.Subject, String.Format("{0}" & vbCrLf & "Cliente : {1}" & vbCrLf & "Correo del Administrador : {2}", MailTemplateInfo.Body, ClientConfigurationInfo.ClientName, ClientConfigurationInfo.AdministratorEmail), False, True, aryAttachments, ClientConfigurationInfo.SmtpSSL)
                                            End If
                                        End If

                                    End If
                                Else
                                    ' The web-service path sends only the To list, the XML text
                                    ' and the PDF bytes. The CC list and any cancellation
                                    ' acknowledgement are not passed.
                                    Dim ToolService As New MinetraToolService.Service1
                                    ' InStrRev gives the 1-based position of the last backslash,
                                    ' which equals the 0-based index just after it. For
                                    ' "C:\tmp\A15-x", InStrRev returns 7, and Substring(7) yields
                                    ' "A15-x", the bare file name.
                                    Dim PDFFile As String = file_name.Substring(InStrRev(file_name, "\"))
                                    ToolService.SendInvoiceEmail(ClientConfigurationInfo.SmtpServer, ClientConfigurationInfo.SmtpPort, ClientConfigurationInfo.SmtpLogin, ClientConfigurationInfo.SmtpPass, MailTemplateInfo.Email, MailTemplateInfo.DisplayName, MailTemplateInfo.Subject, MailTemplateInfo.Body & vbCrLf & "Cliente : " & ClientConfigurationInfo.ClientName & vbCrLf & "Correo del Administrador : " & ClientConfigurationInfo.AdministratorEmail, aryToEmails.ToArray, CLS_Xml.GetXMLString(String.Format("{0}.xml", file_name), String.Empty), String.Format("{0}.xml", PDFFile), CLS_FileAccess.GetFileAsByteArray(String.Format("{0}.pdf", file_name)), String.Format("{0}.pdf", PDFFile))
                                End If
                            Catch Ex As Exception
                                ' Any send failure is rethrown with a Spanish prefix and the
                                ' original message only. The inner exception object is not
                                ' attached.
                                Throw New Exception(String.Format("No se pudo enviar el comprobante por email. {0}", Ex.Message))
                            End Try

                            ' The sent flag is set and persisted only after the send call returned
                            ' without throwing.
                            ComprobanteInfo.IsSent = True
                            SetStatusEnvio(ComprobanteInfo)

                            ' Temp-file cleanup is best effort: a failed delete is swallowed so it
                            ' cannot turn a successful send into an error.
                            Try
                                If File.Exists(String.Format("{0}.xml", file_name)) Then
                                    File.Delete(file_name + ".xml")
                                End If
                                If File.Exists(file_name & ".pdf") Then
                                    File.Delete(file_name + ".pdf")
                                End If
                                If File.Exists(String.Format("{0}.xml", AcuseFileName)) Then
                                    File.Delete(AcuseFileName + ".xml")
                                End If
                            Catch Ex As Exception

                            End Try
                        Else
                            Throw New Exception("La serie no esta asociada a un libro electrónico.")
                        End If
                    Else
                        Throw New Exception("No tiene configurado el servidor SMTP.")
                    End If 'ClientConfigurationInfo.SmtpServer
                Else
                    Throw New Exception("No tiene configurada una plantilla de correo electrónico.")
                End If 'MailTemplateInfo

                Return 1
            Catch Ex As Exception
                Throw Ex
            End Try
        End Function

        ''' <summary>
        ''' Writes one line per row, sorted by invoice type and then billing date, to FileName and
        ''' returns the writer already closed. Each line has the form
        ''' |rfc|serie|folio|format+notes|dd/MM/yyyy HH:mm:ss|price|total|status|type|cancel
        ''' date|file serie|file folio|. For example, price 100 and total 116.5 become
        ''' "|100.00|116.50|". The status is "Cancelado" when anulado is True, else "1". The anio
        ''' and mes parameters are not read here.
        ''' </summary>
        Public Function CreateMonthlySatReport(Data As DataTable, FileName As String, anio As Integer, mes As Integer) As StreamWriter

            Try
                Dim rfcEmisor As String
                Dim sbSerieFolio As New StringBuilder
                Dim sbFecha As New StringBuilder
                Dim sbCVE As New StringBuilder
                Dim sbImpresos As New StringBuilder
                Dim fechaFacturacion As DateTime
                Dim resFechaAnulado As String

                Dim Writer As New StreamWriter(FileName)
                ' The inner handler closes the file before rethrowing, so a bad row does not leave
                ' the output file open.
                Try
                ' Sorting the DefaultView orders the loop without changing the underlying table
                ' rows.
                Data.DefaultView.Sort = "tipo_comprobante asc, fecha_facturacion asc"
                For Each dr As DataRowView In Data.DefaultView
                    sbSerieFolio = New StringBuilder
                    sbFecha = New StringBuilder
                    sbCVE = New StringBuilder
                    sbImpresos = New StringBuilder

                    rfcEmisor = ParseRfcString(dr("rfc_emisor").ToString.Trim)
                    fechaFacturacion = dr("fecha_facturacion")

                    ''linea 1 STARTS

                    sbSerieFolio.Append("|")
                    sbSerieFolio.Append(rfcEmisor)
                    sbSerieFolio.Append("|")
                    sbSerieFolio.Append(dr("serie").ToString())
                    sbSerieFolio.Append("|")
                    sbSerieFolio.Append(dr("folio").ToString())
                    sbSerieFolio.Append("|")
                    ' Format and notes are appended with no separator between them, forming a
                    ' single field.
                    sbSerieFolio.Append(dr("formato_impresion").ToString)
                    sbSerieFolio.Append(dr("observaciones").ToString)
                    sbSerieFolio.Append("|")

                    ' The date is built field by field with zero padding, giving a fixed
                    ' dd/MM/yyyy HH:mm:ss text regardless of culture.
                    sbFecha.Append(dr("fecha_facturacion").Day.ToString.PadLeft(2, "0"))
                    sbFecha.Append("/")
                    sbFecha.Append(dr("fecha_facturacion").Month.ToString.PadLeft(2, "0"))
                    sbFecha.Append("/")
                    sbFecha.Append(dr("fecha_facturacion").Year.ToString.PadLeft(4, "0"))
                    sbFecha.Append(" ")
                    sbFecha.Append(dr("fecha_facturacion").Hour.ToString.PadLeft(2, "0"))
                    sbFecha.Append(":")
                    sbFecha.Append(dr("fecha_facturacion").Minute.ToString.PadLeft(2, "0"))
                    sbFecha.Append(":")
                    sbFecha.Append(dr("fecha_facturacion").Second.ToString.PadLeft(2, "0"))

                    sbImpresos.Append("|")
                    sbImpresos.Append(Format(dr("precio"), "0.00"))
                    sbImpresos.Append("|")
                    sbImpresos.Append(Format(dr("total"), "0.00"))
                    sbImpresos.Append("|")

                    sbCVE.Append("|")


                    ' When the billing date is Date.MinValue or before 2010, the trailing section
                    ' is just "|", so the type, cancel date and file fields are omitted.
                    If fechaFacturacion = Date.MinValue Then
                    Else
                        If fechaFacturacion.Year >= 2010 Then
                            ' Commas in these three values are replaced with "aa" before being
                            ' written.
                            resFechaAnulado = Replace(dr("fecha_anulado").ToString, ",", "aa")
                            Dim archSerie As String = Replace(dr("archivo_serie").ToString, ",", "aa")
                            Dim archFolio As String = Replace(dr("archivo_folio").ToString, ",", "aa")
                            sbCVE.Append(SelectCFDType(dr("tipo_comprobante").ToString))
                            sbCVE.Append("|")
                            sbCVE.Append(resFechaAnulado)
                            sbCVE.Append("|")
                            sbCVE.Append(archSerie)
                            sbCVE.Append("|")
                            sbCVE.Append(archFolio)
                            sbCVE.Append("|")
                        End If
                    End If

                    Dim strDr As String
                    ' A DBNull anulado is treated as not cancelled and yields "1".
                    If Not IsDBNull(dr("anulado")) AndAlso dr("anulado") = True Then
                        strDr = sbSerieFolio.ToString & sbFecha.ToString & sbImpresos.ToString & "Cancelado" & sbCVE.ToString
                    Else
                        strDr = sbSerieFolio.ToString & sbFecha.ToString & sbImpresos.ToString & "1" & sbCVE.ToString
                    End If


                    Writer.WriteLine(strDr)
                Next
                Catch
                    Writer.Close()
                    Throw
                End Try

                Writer.Close()
                Return Writer
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Writes the invoice XML to XmlFileName + ".xml" and returns 0; parse or write errors
        ''' propagate. If "&lt;cfdi:Comprobante" appears after position 0, everything before it is
        ''' cut off. For example, a 38-character prefix gives p = 38 and keeps the text from index
        ''' 38. This also overwrites ComprobanteInfo.CFDXML with the trimmed text.
        ''' </summary>
        Public Shared Function SaveToFile(ComprobanteInfo As CLS_ComprobanteInfo, XmlFileName As String) As Integer
            Try
                Dim xml As New Xml.XmlDocument
                Dim p As Integer = ComprobanteInfo.CFDXML.IndexOf("<cfdi:Comprobante")
                Dim ini As Integer
                ' A tag at position 0 or an absent tag (-1) leaves ini at 0, so the whole string
                ' is loaded unchanged.
                If p > 0 Then
                    ini = p
                End If
                If ini > 0 Then
                    ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(ini, ComprobanteInfo.CFDXML.Length - ini)
                End If

                xml.LoadXml(ComprobanteInfo.CFDXML)
                xml.Save(XmlFileName + ".xml")
                Return 0
            Catch Ex As Exception
                Throw Ex
            End Try
        End Function

        ''' <summary>
        ''' Same trimming and save as SaveToFile, applied to AcuseCancelado. It also looks for
        ''' "&lt;cfdi:Comprobante", so an acknowledgement without that tag is saved whole. The
        ''' trimmed text replaces ComprobanteInfo.AcuseCancelado.
        ''' </summary>
        Public Shared Function SaveAcuseCancelacionToFile(ComprobanteInfo As CLS_ComprobanteInfo, XmlAcuseName As String) As Integer
            Try
                Dim xml As New Xml.XmlDocument
                Dim p As Integer = ComprobanteInfo.AcuseCancelado.IndexOf("<cfdi:Comprobante")
                Dim ini As Integer
                If p > 0 Then
                    ini = p
                End If
                If ini > 0 Then
                    ComprobanteInfo.AcuseCancelado = ComprobanteInfo.AcuseCancelado.Substring(ini, ComprobanteInfo.AcuseCancelado.Length - ini)
                End If

                xml.LoadXml(ComprobanteInfo.AcuseCancelado)
                xml.Save(XmlAcuseName + ".xml")
                Return 0
            Catch Ex As Exception
                Throw Ex
            End Try
        End Function

        ''' <summary>
        ''' Maps the invoice type's TipoCfd to a label: "1" Factura, "2" Nota Cargo, "3" Nota
        ''' Crédito, anything else Factura. CInt throws if the column text is not numeric.
        ''' </summary>
        Private Function SelectCFDType(ByVal strtipo_comprobante As String) As String
            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo
            Select Case TipoComprobanteBAL.GetTipoComprobante(CInt(strtipo_comprobante)).TipoCfd
                Case "1" : Return "Factura"
                Case "2" : Return "Nota Cargo"
                Case "3" : Return "Nota Crédito"
                Case Else
                    Return "Factura"
            End Select
        End Function

        ''' <summary>
        ''' Delegates directly to the DAO held in m_ComprobanteDAO, so that field must already be
        ''' assigned. SendByMailEx and ExisteComprobanteConcentrador create one here.
        ''' </summary>
        Public Function GetCFDTypeByOperType(OperType As Integer) As Integer
            Dim d As Integer = -1
            Return Me.m_ComprobanteDAO.GetCFDTypeByOperType(OperType)
        End Function


        ''' <summary>
        ''' Returns FileName with ".pdf" appended; ComprobanteInfo is not read.
        ''' </summary>
        Private Function createXmlFileName(ComprobanteInfo As CLS_ComprobanteInfo, FileName As String) As String
            Try
                FileName = FileName & ".pdf"
                Return FileName

            Catch Ex As Exception
                Throw Ex
            End Try
        End Function


        ''' <summary>
        ''' Sets ComprobanteInfo.Id to the stored Id when found, or 0 when not, and returns whether
        ''' it was found.
        ''' </summary>
        Public Function ExisteComprobante(ComprobanteInfo As CLS_ComprobanteInfo, _
                                          Optional Fechafacturacion As Date = Nothing) As Boolean

            Try
                Dim exist As CLS_ComprobanteInfo

                ' Versions gCFD32 and gCFDI33 are matched only by UUID; other versions are matched
                ' by serie/folio and the optional billing date.
                If ComprobanteInfo.Version = gCFD32 OrElse ComprobanteInfo.Version = gCFDI33 Then
                    exist = Me.m_ComprobanteDAO.GetComprobanteByUUID(ComprobanteInfo)

                Else
                    exist = Me.m_ComprobanteDAO.GetComprobanteBySerieFolio(ComprobanteInfo, Fechafacturacion)

                    ' A serie/folio match whose UUID differs from the incoming one is not trusted.
                    ' The lookup is redone by UUID, and a miss there reports the invoice as
                    ' absent.
                    If Not exist Is Nothing Then
                        If exist.UUID <> ComprobanteInfo.UUID Then
                            exist = Me.m_ComprobanteDAO.GetComprobanteByUUID(ComprobanteInfo)
                        End If
                    End If
                End If

                If Not exist Is Nothing Then
                    ComprobanteInfo.Id = exist.Id
                    Return True
                Else
                    ComprobanteInfo.Id = 0
                    Return False
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Book-scoped variant: gCFDI40 also goes by UUID here, and both lookups are limited to
        ''' Book_Name. There is no UUID cross-check after a serie/folio match.
        ''' </summary>
        Public Function ExisteComprobante(ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As Boolean
            Try
                Dim exist As CLS_ComprobanteInfo

                If ComprobanteInfo.Version = gCFD32 OrElse ComprobanteInfo.Version = gCFDI33 OrElse ComprobanteInfo.Version = gCFDI40 Then
                    exist = Me.m_ComprobanteDAO.GetComprobanteByUUID(ComprobanteInfo, Book_Name)
                Else
                    exist = Me.m_ComprobanteDAO.GetComprobanteBySerieFolio(ComprobanteInfo, Book_Name)
                End If

                If Not exist Is Nothing Then
                    ComprobanteInfo.Id = exist.Id
                    Return True
                Else
                    ComprobanteInfo.Id = 0
                    Return False
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Creates a new DAO, replacing the instance one, and searches by serie/folio using both
        ''' the local and remote connection strings. It sets Id to the match or to 0.
        ''' </summary>
        Public Function ExisteComprobanteConcentrador(ByVal ComprobanteInfo As CLS_ComprobanteInfo, conStringLocal As String, conStringRemote As String) As Boolean
            Try
                Me.m_ComprobanteDAO = New CLS_ComprobanteDAO
                Dim exist As CLS_ComprobanteInfo = Me.m_ComprobanteDAO.GetComprobanteBySerieFolioConcentrador(ComprobanteInfo, conStringLocal, conStringRemote)

                If Not exist Is Nothing Then
                    ComprobanteInfo.Id = exist.Id
                    Return True
                Else
                    ComprobanteInfo.Id = 0
                    Return False
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function


    End Class ' CLS_ComprobanteBAL

End Namespace
