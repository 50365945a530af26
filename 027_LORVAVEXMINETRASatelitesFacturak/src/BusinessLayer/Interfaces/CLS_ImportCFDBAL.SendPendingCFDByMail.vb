' Reads and normalizes CFD XML text, wraps a complement's raw XML into a serialized document,
' refreshes stored received comprobantes from the status returned by EstatusAnteSAT, exports a
' comprobante to PDF through Crystal Reports or a stored attachment, and mails administrators a
' spreadsheet of pending CFDs collected across configured companies. The mail routine keeps a
' fixed order: check the SMTP and administrator settings, build the company list (falling back to
' the default company), gather one DataTable per company into a DataSet, write it to an .xlsx
' file, send it, then delete the file. The two checks at the end read the same NH configuration
' and return False when it is missing or fails to load.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports System.IO
Imports System.Text
Imports System.Xml

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL

#Region "*** Public Members ***"

        ''' <summary>
        ''' Delegates straight to the DAO; what comes back for an unknown or empty UUID is decided
        ''' there.
        ''' </summary>
        Public Shared Function GetImportCFDXMLTableByUUID(uuid As String) As DataTable
            Return CLS_ImportCFDXMLDAO.GetImportCFDXMLTableByUUID(uuid)
        End Function

#End Region

        ''' <summary>
        ''' Complemento is untyped, so Any and ToString are bound late at run time; the argument
        ''' must expose an Any string holding one well-formed XML element, otherwise LoadXml throws.
        ''' When Any is empty the result is Nothing.
        ''' </summary>
        Public Function BuildComplement(Complemento) As Object
            Dim RetVal = Nothing
            Complemento.ToString()
            Try
                'Si el nodo es diferente de vacio
                If Complemento.Any <> String.Empty Then
                    'Declaramos la variable document
                    Dim doc As New XmlDocument()
                    ' Parsing Any makes its root element the DocumentElement that the fragment is
                    ' appended to.
                    doc.LoadXml(Complemento.Any)
                    Dim node As XmlElement = doc.DocumentElement
                    'Declaramos la variable fragment
                    Dim frag = doc.CreateDocumentFragment
                    'Definimos el contenido del framento
                    frag.InnerXml = Complemento.Any
                    node.AppendChild(frag)
                    Dim sw As New StringWriter()
                    Dim xw As New XmlTextWriter(sw)
                    doc.WriteTo(xw)
                    RetVal = sw.ToString()
                End If


            Catch ex As Exception
                Throw ex
            End Try
            Return RetVal
        End Function

        ''' <summary>
        ''' The file is always decoded with code page 65001 (UTF-8).
        ''' </summary>
        Public Shared Function ReadTextFile(FileName As String, Optional Encoding As Encoding = Nothing) As String
            Dim RetVal As String
            Try
                Using TextReader As New StreamReader(FileName, System.Text.Encoding.GetEncoding(65001))
                    RetVal = TextReader.ReadToEnd
                End Using
                ' Repeats until no run of six spaces is left, each replaced by one space; 12
                ' spaces become 2 and 7 become 2, while runs shorter than six are kept.
                Do While RetVal.Contains("      ")
                    RetVal = RetVal.Replace("      ", " ")
                Loop

                Dim start As Integer = 0
                ' For each "Addenda" found from start, start moves 18 characters past its first
                ' letter and spaces go in at start+2, start+6 and start+12, each offset measured
                ' after the previous insert; e.g. a match at 100 gives start 118 and spaces at
                ' 120, 124 and 130. The next search starts inside the edited area, so the same
                ' match is not found again, while a later occurrence such as a closing tag is
                ' processed too. If the text ends too soon, Insert throws and the error surfaces
                ' through the Catch below.
                While (RetVal.IndexOf("Addenda", start) <> -1)
                    start = RetVal.IndexOf("Addenda", start) + 18
                    RetVal = RetVal.Insert(start + 2, " ")
                    RetVal = RetVal.Insert(start + 6, " ")
                    RetVal = RetVal.Insert(start + 12, " ")

                End While

            Catch e As Exception
                ' Every failure, a missing file included, is rethrown as a plain Exception that
                ' carries only the original message, not the original exception.
                Throw New Exception(String.Format("No se pudo leer el archivo seleccionado: {0}", e.Message))
            End Try
            Return RetVal
        End Function

        ''' <summary>
        ''' Obtiene el archivo pi
        ''' </summary>
        Function GetXMLString(XMLPath As String) As String
            ' Reads the whole file with StreamReader's default encoding detection, flattens it
            ' onto one line and rewrites fixed substrings; an empty path or a missing file raises
            ' "Archivo no existe", which the Catch below wraps.
            Dim RetVal As String
            Try
                If Not String.IsNullOrEmpty(XMLPath) AndAlso File.Exists(XMLPath) Then
                    RetVal = String.Empty
                    If Not String.IsNullOrEmpty(XMLPath) AndAlso File.Exists(XMLPath) Then

                        Using SR As New StreamReader(XMLPath)
                            RetVal = SR.ReadToEnd
                        End Using


                    End If

                    ' Line breaks are removed rather than turned into spaces, so text split across
                    ' lines is joined directly.
                    RetVal = RetVal.Replace(Chr(10), String.Empty)
                    RetVal = RetVal.Replace(Chr(13), String.Empty)

                    ' Three single passes, not a loop: runs of up to five spaces end as one space,
                    ' but longer runs can keep two; eight spaces become four, then three, then
                    ' two.
                    RetVal = RetVal.Replace("    ", "  ")
                    RetVal = RetVal.Replace("   ", "  ")
                    RetVal = RetVal.Replace("  ", " ")
                    ' After the passes above, whitespace between tags is usually one space, so
                    ' "</a>" CR LF and two spaces before "<b>" ends as "</a><b>".
                    RetVal = RetVal.Replace("> <", "><")
                    RetVal = RetVal.Replace("<cfdi:Conceptos ><cfdi:Concepto", "<cfdi:Conceptos><cfdi:Concepto")
                    RetVal = RetVal.Replace("</cfdi:Concepto></cfdi:Conceptos>", "</cfdi:Concepto></cfdi:Conceptos>")
                    RetVal = RetVal.Replace("</cfdi:Conceptos>   <cfdi:Impuestos", "</cfdi:Conceptos><cfdi:Impuestos")
                    ' Puts a space back in front of each TimbreFiscalDigital opening tag, undoing
                    ' the join above for that element only.
                    RetVal = RetVal.Replace("<tfd:TimbreFiscalDigital ", " <tfd:TimbreFiscalDigital ")
                    ' These replacements are case-sensitive and need the leading space, so only
                    ' attributes written in exactly these forms are renamed; the lowercase
                    ' "sello=" and "total=" are the spellings ValidarContraElSATSinMsj searches
                    ' for.
                    RetVal = RetVal.Replace(" SchemaLocation=", " xsi:schemaLocation=")
                    RetVal = RetVal.Replace(" Sello=", " sello=")
                    RetVal = RetVal.Replace(" cfdi:Total=", " total=")
                    ' Removes the colon, so the attribute no longer uses the reserved xml prefix.
                    RetVal = RetVal.Replace("xml:lang", "xmllang")
                    ' Fixed tokens are replaced one-for-one; Replace is global, so every
                    ' occurrence changes.
                    RetVal = RetVal.Replace("SINAPI", "ΣΙΝΑΠΙ")
                    RetVal = RetVal.Replace("CADENA_ORIGEN_14", "CADENA_DESTINO_14")
                    RetVal = RetVal.Replace("CADENA_ORIGEN_15", "CADENA_DESTINO_15")
                    RetVal = RetVal.Replace("CADENA_ORIGEN_16", "CADENA_DESTINO_16")
                    RetVal = RetVal.Replace("CADENA_ORIGEN_17", "CADENA_DESTINO_17")
                    RetVal = RetVal.Replace("CADENA_ORIGEN_18", "CADENA_DESTINO_18")
                    Return RetVal
                Else
                    Throw New Exception("Archivo no existe")
                End If

            Catch ex As Exception
                ' The message goes to the console and is rethrown, so callers see "Archivo no
                ' existe" and read errors with the same prefix.
                Dim msg = String.Format("No se pudo leer el archivo seleccionado: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Takes comma-separated numeric ids. For each id it loads the received comprobante, cuts
        ''' the total out of its XML, asks EstatusAnteSAT for the status, sets the cancellation
        ''' flags, saves with SetComprobanteVigente and, when the save returns a positive value,
        ''' reloads by UUID and calls SetEstatusDeComprobanteRespectoAGuardata. The empty Catch
        ''' swallows every exception, so a failing id ends the loop silently and later ids are not
        ''' processed.
        ''' </summary>
        Public Function ValidarContraElSATSinMsj(IdComprobantesRecibidos As String) As Boolean
            Dim retVal As Boolean

            Dim Vigentes As Integer = 0
            Dim Canceladas As Integer = 0
            Dim Duplicadas As Integer = 0
            Try
                If Not String.IsNullOrEmpty(IdComprobantesRecibidos) Then
                    Dim ids = IdComprobantesRecibidos.Split(","c)
                    For n = 0 To ids.Length - 1
                        ' Lets the Windows Forms message loop handle pending events between ids.
                        System.Windows.Forms.Application.DoEvents()
                        ' An empty piece, such as one left by a trailing comma, makes CInt throw
                        ' and stops the run through the outer Catch.
                        Dim IdComprobante = CInt(ids(n))
                        Dim BookId As Integer = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetId("FACTURAS RECIBIDAS")
                        Dim ms_CFDBAL As New CLS_ComprobanteBAL
                        Dim m_ComprobanteInfo As New CLS_ComprobanteInfo

                        m_ComprobanteInfo.Id = IdComprobante
                        m_ComprobanteInfo.ComprobanteBookId = BookId
                        m_ComprobanteInfo = ms_CFDBAL.GetComprobanteRecibido(IdComprobante)
                        ' Ids with no record, or with an Id of zero or less, are skipped.
                        If Not m_ComprobanteInfo Is Nothing AndAlso m_ComprobanteInfo.Id > 0 Then

                            Dim wasCancelled = m_ComprobanteInfo.IsCancelled
                            If (m_ComprobanteInfo.IsCancelled) Then
                                Canceladas = Canceladas + 1
                            End If

                            Dim isvalid As Boolean = True

                            ' Takes 50 characters starting 8 past the first "total=" (or "Total="
                            ' when there is no lowercase match; IIf evaluates both IndexOf calls),
                            ' then keeps the text before "sello=" and converts it to Decimal
                            ' implicitly. Fewer than 50 remaining characters, or no "sello="
                            ' inside those 50, makes Substring throw and ends the run.
                            Dim Total As String = m_ComprobanteInfo.CFDXML.Substring((IIf(m_ComprobanteInfo.CFDXML.IndexOf("total=") <> -1, m_ComprobanteInfo.CFDXML.IndexOf("total="), m_ComprobanteInfo.CFDXML.IndexOf("Total=")) + 8), 50)
                            Dim dblTotal As Decimal = Total.Substring(0, Total.IndexOf("sello="))

                            ' Passes the emisor RFC, the receptor RFC, the total as Double and the
                            ' UUID.
                            Dim estatus = ms_CFDBAL.EstatusAnteSAT(m_ComprobanteInfo.EmisorRFC.ToString(), m_ComprobanteInfo.ReceptorRfc.ToString(), CDbl(dblTotal), m_ComprobanteInfo.UUID)


                            ' Only "Found" and "Cancelado" are recognized; any other result is
                            ' recorded as "Busqueda Fallida" and leaves isvalid True, so the
                            ' comprobante is handled as not cancelled.
                            If (estatus = "Found" Or estatus = "Cancelado") Then
                                If (estatus = "Found") Then
                                    isvalid = True
                                End If
                                If (estatus = "Cancelado") Then
                                    isvalid = False
                                End If
                                m_ComprobanteInfo.EstatusSAT = estatus
                            Else
                                m_ComprobanteInfo.EstatusSAT = "Busqueda Fallida"
                            End If

                            'Validar si la factura esta cancelada
                            If Not isvalid Then
                                Vigentes = Vigentes + 1
                                ' A cancellation date is stamped only when its flag was not
                                ' already set, so an earlier date is kept; then both flags are
                                ' set.
                                If (Not m_ComprobanteInfo.isCancelledSAT) Then m_ComprobanteInfo.CancelledOnSAT = Date.Now
                                If (Not m_ComprobanteInfo.IsCancelled) Then m_ComprobanteInfo.CancelledOn = Date.Now

                                m_ComprobanteInfo.IsCancelled = True
                                m_ComprobanteInfo.isCancelledSAT = True
                            Else
                                ' Any status other than "Cancelado" clears both flags, a failed
                                ' lookup included, so an earlier cancellation mark is removed.
                                m_ComprobanteInfo.IsCancelled = False
                                m_ComprobanteInfo.isCancelledSAT = False
                            End If
                            Dim ReturnValue = ms_CFDBAL.SetComprobanteVigente(m_ComprobanteInfo)


                            ' The follow-up status call works on a fresh copy reloaded from the
                            ' "FACTURAS RECIBIDAS" book, not on the object edited above.
                            If ReturnValue > 0 Then
                                m_ComprobanteInfo = ms_CFDBAL.GetComprobante(m_ComprobanteInfo.UUID, "FACTURAS RECIBIDAS")
                                Dim isCancelled = m_ComprobanteInfo.IsCancelled
                                ms_CFDBAL.SetEstatusDeComprobanteRespectoAGuardata(m_ComprobanteInfo)
                            End If
                        End If
                    Next
                    Vigentes.ToString()
                    Canceladas.ToString()
                    Duplicadas.ToString()
                    Vigentes.ToString()
                    Vigentes.ToString()
                End If
            Catch
            End Try
            Return retVal

        End Function

        ''' <summary>
        ''' Writes a PDF to the file path given in directorio, used both as the DiskFileName and as
        ''' the WriteFile target. A received comprobante with a stored PDF attachment has that
        ''' attachment written directly; otherwise a Crystal report is built from the comprobante's
        ''' data source and exported. Exceptions are swallowed and give False.
        ''' </summary>
        Public Function GenericPDF(ByVal m_ComprobanteInfo As CLS_ComprobanteInfo,
                                   ByVal CfdDirection As CLS_ComprobanteInfo.eCFDDirection,
                                   ByVal directorio As String) As Boolean

            Dim retVal As Boolean

            Try
                If Not m_ComprobanteInfo Is Nothing Then
                    Dim rpt As New CrystalDecisions.CrystalReports.Engine.ReportDocument
                    Dim oDestination As CrystalDecisions.Shared.DiskFileDestinationOptions = Nothing

                    Dim ms_CFDBAL As New CLS_ComprobanteBAL
                    ' Version "2.2" skips all export work, yet the method still returns True.
                    If m_ComprobanteInfo.Version <> "2.2" Then
                        Dim oSerieBAL As New CLS_SerieBAL
                        Dim m_SerieInfo As New CLS_SerieInfo
                        ' Emitted comprobantes use the series of their own folio; received ones
                        ' use the "SINSERIE" series.
                        If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                            m_SerieInfo = oSerieBAL.GetSeriesBySerie(m_ComprobanteInfo.FolioSeries)
                        Else
                            m_SerieInfo = oSerieBAL.GetSeriesBySerie("SINSERIE")
                        End If


                        Dim dsReport As DataSet
                        Dim strRptFile As String

                        If CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas Then
                            Dim FileFieldAttachmentBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                            ' When an attachment name exists the method returns here: True only if
                            ' bytes were found, and a name without data gives False without trying
                            ' the report.
                            Dim FileName = FileFieldAttachmentBAL.GetFileName(m_ComprobanteInfo.OperationBookId, "FACTURAS RECIBIDAS", m_ComprobanteInfo.OperationId, "PDF")
                            If Not String.IsNullOrEmpty(FileName) Then
                                Dim Bytes = FileFieldAttachmentBAL.GetFileData(m_ComprobanteInfo.OperationBookId, "FACTURAS RECIBIDAS", m_ComprobanteInfo.OperationId, "PDF")
                                If Not Bytes Is Nothing Then
                                    CLS_FileAccess.WriteFile(directorio, Bytes)
                                    retVal = True
                                End If
                                Return retVal
                            End If
                        End If

                        dsReport = ms_CFDBAL.GetReportDataSource(m_ComprobanteInfo, m_SerieInfo)


                        ' A missing or table-less data source skips the export but still ends with
                        ' True.
                        If Not dsReport Is Nothing AndAlso dsReport.Tables.Count > 0 Then

                            ' The print rule picks the template; without one, a template is looked
                            ' up from the comprobante. Either name is joined to
                            ' gSystemConfig.TempDirectory by plain concatenation, so that
                            ' directory must end with a separator.
                            Dim printTemplateInfo As CLS_PrintTemplateInfo = ms_CFDBAL.GetComprobantePrintRule(m_ComprobanteInfo, m_SerieInfo, dsReport)
                            strRptFile = String.Empty
                            If Not printTemplateInfo Is Nothing Then
                                Dim CFDPrintTemplateBAL As New CLS_PrintTemplateBAL
                                strRptFile = gSystemConfig.TempDirectory & CFDPrintTemplateBAL.LookForRPTPublished(printTemplateInfo)
                            Else
                                strRptFile = gSystemConfig.TempDirectory & ms_CFDBAL.LookForRPTPublished(m_ComprobanteInfo)
                            End If

                            ' Only emitted comprobantes with missing values are saved before
                            ' rendering, with Date.MinValue as the date.
                            If ms_CFDBAL.FaltanValoresEnComprobante(m_ComprobanteInfo) AndAlso CfdDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas Then
                                ms_CFDBAL.Save(m_ComprobanteInfo, Date.MinValue)
                            End If
                            rpt.Load(strRptFile)
                            rpt.SetDataSource(dsReport)
                            Dim QRCodeBAL As New CLS_ComprobanteBAL
                            ' The QR parameters are set on the report after Load and
                            ' SetDataSource, which they rely on.
                            QRCodeBAL.LoadQRCodeParameters(rpt, m_ComprobanteInfo)

                            oDestination = New CrystalDecisions.Shared.DiskFileDestinationOptions
                            oDestination.DiskFileName = directorio
                            rpt.ExportOptions.ExportDestinationType = CrystalDecisions.[Shared].ExportDestinationType.DiskFile
                            ' The Word format is overwritten two lines below; PortableDocFormat is
                            ' the value Export uses, with PdfRtfWordFormatOptions covering both
                            ' formats.
                            rpt.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.WordForWindows
                            rpt.ExportOptions.ExportFormatOptions = New CrystalDecisions.[Shared].PdfRtfWordFormatOptions
                            rpt.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat
                            rpt.ExportOptions.DestinationOptions = oDestination
                            rpt.Export()
                            oDestination = Nothing
                            Dim QRCodeDAL As New CLS_QRCodeBAL
                            QRCodeDAL.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString


                        End If

                    End If
                    ' Reached whenever the comprobante is not Nothing and nothing threw, whichever
                    ' branch ran.
                    retVal = True
                End If
            Catch
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Passing Nothing means no group filter, so every configured project is read.
        ''' </summary>
        Public Function SendPendingCFDByMail() As Boolean
            Return SendPendingCFDByMail(Nothing)
        End Function
        ''' <summary>
        ''' Returns True only after the mail is sent; if no company has pending rows, no file is
        ''' written, no mail goes out and the result is False. Errors in the setup or the send are
        ''' rethrown with an added prefix, while errors for one company or in the export are only
        ''' logged.
        ''' </summary>
        Public Function SendPendingCFDByMail(MultiCompanyGroup As String) As Boolean

            Dim retVal As Boolean
            Try
                Dim EstuderConfig = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()
                If EstuderConfig Is Nothing Then
                    Throw New Exception("No se encuentra definida la configuración del sistema.")
                End If
                ' All four SMTP values are required; SmtpSSL is not checked.
                If String.IsNullOrWhiteSpace(EstuderConfig.SmtpServer) OrElse String.IsNullOrWhiteSpace(EstuderConfig.SmtpLogin) OrElse String.IsNullOrWhiteSpace(EstuderConfig.SmtpPass) OrElse String.IsNullOrWhiteSpace(EstuderConfig.SmtpPort) Then
                    Throw New Exception("No se encuentran definidos los parámetros SMTP en la configuración del sistema.")
                End If
                If String.IsNullOrWhiteSpace(EstuderConfig.AdministratorEmail) Then
                    Throw New Exception("No se encuentra definido el correo del administrador en la configuración del sistema.")
                End If

                Dim Emails = EstuderConfig.AdministratorEmail.Split(New String() {",", ";"}, StringSplitOptions.RemoveEmptyEntries)
                Dim DestinationRecipients As New List(Of String)
                If Emails IsNot Nothing AndAlso Emails.Length > 0 Then
                    For Each m In Emails
                        Dim Email = m.ToString
                        If CLS_Email.IsValidEmailAddress(Email) Then
                            DestinationRecipients.Add(Email)
                        End If
                    Next
                End If
                If DestinationRecipients.Count <= 0 Then
                    Throw New Exception("No se encuentra definido un correo electrónico válido para notificar al administrador, no se puede continuar.")
                End If


                ' A missing configuration or project list is replaced with an empty one, so the
                ' lookups below never run on Nothing.
                Dim MultiCompanyConfig = CLS_MultiCompanyConfigInfo.LoadConfig()
                If MultiCompanyConfig Is Nothing Then MultiCompanyConfig = New CLS_MultiCompanyConfigInfo
                If MultiCompanyConfig.ProjectsConfigList Is Nothing Then
                    MultiCompanyConfig.ProjectsConfigList = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                End If
                Dim ConfigList As List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                If Not String.IsNullOrWhiteSpace(MultiCompanyGroup) Then
                    ConfigList = MultiCompanyConfig.GetProyectsConfigList(MultiCompanyGroup)
                Else
                    ConfigList = MultiCompanyConfig.GetProyectsConfigList
                End If

                Dim IsMultiCompany As Boolean = True
                ' With no project entries, one entry is built from the default company's RFC and
                ' the current project code, and IsMultiCompany False makes the loop use this
                ' instance's ConnectionString instead of a per-project lookup.
                If ConfigList Is Nothing OrElse ConfigList.Count <= 0 Then
                    Dim defaultCompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo
                    If defaultCompaniaInfo Is Nothing Then
                        Throw New Exception("Nombre del finalizador no especificado, no se puede iniciar proceso")
                    End If

                    If ConfigList Is Nothing Then ConfigList = New List(Of CLS_MultiCompanyConfigInfo.ProjectConfigInfo)
                    ConfigList.Add(New CLS_MultiCompanyConfigInfo.ProjectConfigInfo() With {.RFC = defaultCompaniaInfo.Rfc, .ProjectId = PROCNASA.GLOBAL.CONFIG.ProjectCode})
                    IsMultiCompany = False


                End If

                Dim Data As New DataSet
                If ConfigList IsNot Nothing AndAlso ConfigList.Count > 0 Then
                    For Each CompanyConfig In ConfigList
                        ' Each company has its own Try, so a failing company is logged and skipped
                        ' while the rest continue.
                        Try
                            Dim ConnString As String
                            If IsMultiCompany Then
                                ConnString = MOD_Funciones.GetProjectConnectionString(CompanyConfig.ProjectId)
                            Else
                                ConnString = Me.ConnectionString
                            End If
                            If String.IsNullOrWhiteSpace(ConnString) Then
                                Throw New Exception(String.Format("No se pudo establecer la conexión con la empresa con ID: [{0}]", CompanyConfig.ProjectId))
                            End If
                            Using CFDDAL As New CLS_ReceivedComprobanteBAL() With {.ConnectionString = ConnString}
                                Using CPsPendingToMail = CFDDAL.GetPendingCFD()
                                    If CPsPendingToMail IsNot Nothing AndAlso CPsPendingToMail.Rows.Count > 0 Then
                                        ' Each table is named with the company RFC; a second
                                        ' company with the same RFC makes Tables.Add throw
                                        ' DuplicateNameException, which is logged as that
                                        ' company's error. Empty tables are never added.
                                        CPsPendingToMail.TableName = CompanyConfig.RFC

                                        Data.Tables.Add(CPsPendingToMail)
                                    End If
                                End Using
                            End Using
                        Catch CompEx As Exception
                            CLS_EventLog.AppendToLogFile(String.Format("Empresa con RFC: [{0}] generó el siguiente error al obtener los CFDs para enviar por correo: {1}", CompanyConfig.RFC, CompEx.Message))
                        End Try
                    Next
                End If

                Dim ExcelFilePath As String = Nothing
                Try
                    If Data IsNot Nothing AndAlso Data.Tables.Count > 0 Then

                        ' The file goes in "Archivos temporales" under the current working
                        ' directory, named with a minute-level yyMMdd_HHmm stamp, so two runs in
                        ' the same minute use the same name.
                        ExcelFilePath = System.IO.Path.Combine(Environment.CurrentDirectory, "Archivos temporales")
                        If Not System.IO.Directory.Exists(ExcelFilePath) Then System.IO.Directory.CreateDirectory(ExcelFilePath)
                        ExcelFilePath = System.IO.Path.Combine(ExcelFilePath, String.Format("CFDsPendientesPorEnviarAlProveedor_{0}.xlsx", Now.ToString("yyMMdd_HHmm")))

                        ' The folder and the name without extension are passed separately; the
                        ' attachment check further down tests the exact ExcelFilePath, so a file
                        ' saved under another name is not attached.
                        CLS_Excel.Save2ExcelFile(Data, System.IO.Path.GetDirectoryName(ExcelFilePath), System.IO.Path.GetFileNameWithoutExtension(ExcelFilePath))
                    End If
                Catch ex As Exception
                    ' An export failure is only logged; ExcelFilePath stays set, so the mail is
                    ' still sent, without the attachment.
                    CLS_EventLog.AppendToLogFile(String.Format("Se genero el siguiente error al exportar el reporte de CFDs pendientes por enviar al proveedor: {0}", ex.Message))
                Finally
                    ' The DataSet is disposed whether or not the export worked.
                    If Data IsNot Nothing Then Data.Dispose() : Data = Nothing
                End Try

                '========== Enviar correo con reporte ============

                Try
                    If ExcelFilePath IsNot Nothing Then

                        Dim htmlBodyMessage As String = "<p>"
                        htmlBodyMessage &= "Buen día,"
                        htmlBodyMessage &= "<br><br>"
                        htmlBodyMessage &= "Se informa que existen CFDs recibidos de Proveedores que requieren ser notificados que los mismos contienen información errónea, por favor valide el archivo adjunto y contacte a los proveedores necesarios."
                        htmlBodyMessage &= "<br>"
                        htmlBodyMessage &= "</p>"

                        Dim AttachmentFiles As List(Of String) = Nothing
                        ' The attachment, and the closing paragraph that goes with it, are added
                        ' only when the file exists.
                        If Path.HasExtension(ExcelFilePath) AndAlso System.IO.File.Exists(ExcelFilePath) Then
                            AttachmentFiles = New List(Of String)
                            AttachmentFiles.Add(ExcelFilePath)
                            htmlBodyMessage &= "<p>Agradecemos de antemano sus comentarios y su motivación para seguir creciendo.<p/>"
                        End If

                        With EstuderConfig
                            ' SmtpLogin is both the login and the sender address; the subject
                            ' starts with C_Finalizacion in brackets.
                            CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, String.Format("[{0}] Reporte de CFDs Pendientes Por Enviar Al Proveedor", PROCNASA.BusinessLayer.CLS_Constantes.C_Finalizacion), DestinationRecipients, PROCNASA.BusinessLayer.CLS_Constantes.C_Finalizacion, htmlBodyMessage, False, False, AttachmentFiles, .SmtpSSL)
                        End With


                        retVal = True
                    End If
                Catch mex As Exception
                    ' The outer Catch wraps this exception again, so the final message carries
                    ' both prefixes.
                    Throw New Exception(String.Format("No se pudo enviar el correo con el reporte de CFDs Pendientes Por Enviar Al Proveedor. {0}", mex.Message))
                Finally
                    '=== Borrar archivo temporal ====
                    Try
                        ' File.Exists returns False for Nothing, so nothing is deleted when no
                        ' report was made; deletion errors are ignored.
                        If System.IO.File.Exists(ExcelFilePath) Then System.IO.File.Delete(ExcelFilePath)
                    Catch

                    End Try
                End Try
            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo obtener o enviar los CFDs pendientes por entregar al proveedor. {0}", ex.Message))
            End Try

            Return retVal
        End Function

        ''' <summary>
        ''' Returns EnableValInterna from the NH configuration; a missing configuration or a load
        ''' error gives False.
        ''' </summary>
        Public Function IsEnabledValInternaNH() As Boolean

            Try
                Dim ConfigInfo = EntityObjects.Clientes.ValroNor.CLS_NHConfig_Info.LoadConfig()

                If Not ConfigInfo Is Nothing Then
                    Return ConfigInfo.EnableValInterna
                End If

            Catch

            End Try
            Return False

        End Function
        ''' <summary>
        ''' Same loading and fallback as IsEnabledValInternaNH, but returns AdjustMessajes.
        ''' </summary>
        Public Function IsEnabledAdjustSupplierResponse() As Boolean

            Try
                Dim ConfigInfo = EntityObjects.Clientes.ValroNor.CLS_NHConfig_Info.LoadConfig()

                If Not ConfigInfo Is Nothing Then
                    Return ConfigInfo.AdjustMessajes
                End If
            Catch

            End Try
            Return False

        End Function

    End Class
End Namespace
