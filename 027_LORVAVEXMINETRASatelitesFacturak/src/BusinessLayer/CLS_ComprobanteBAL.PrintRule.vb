#Region " Imports "

Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.IO
Imports Cfdi32 = eFacturasCore.V32
Imports Cfdi33 = eFacturasCore.V33
Imports System.Xml.Serialization
Imports System.Xml
Imports DevExpress.XtraReports.Parameters
Imports DevExpress.XtraReports.UI
Imports eFacturasCore
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Framework.ReportTools.Reports
Imports LORVAVEX.MINETRA.Framework.ReportTools.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Xml.Schema
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports System.Windows.Forms

#End Region

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

#Region "Métodos Propiedades Privadas Para Facturas Fijas"
        Public Function SendOperationToFacturasFijas2(ByVal OperacionId As Integer,
                                                      ByVal OperacionBookId As Integer,
                                                      ByVal SerieName As String,
                                                      ByVal AplicationDate As Date) As Boolean
            Try
                ' The serie found by name supplies the source book id for ImportDocument below; if
                ' GetSeriesBySerie gives Nothing, reading BookId fails inside the Try and surfaces
                ' through the rethrow at the end.
                Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(SerieName)
                Dim facturasFijasBAL = New CLS_FacturasFijasBAL()
                ' Runs before any import, so a failure here stops the method before anything is
                ' read or saved.
                facturasFijasBAL.VerifyFacturasFijas()
                Dim BookDocumentBAL As CLS_Book_Document = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CLS_Book().GetBook("4793"))
                BookDocumentBAL.ImportDocument(serieInfo.BookId, OperacionId)
                If (BookDocumentBAL.dtEnc IsNot Nothing) Then
                    If BookDocumentBAL.dtEnc.Rows.Count > 0 Then
                        ' Only the first header row is changed; the certification, stamping, UUID,
                        ' SAT chain, foreign-trade amounts and account labels are reset, so the
                        ' saved copy carries none of these values from the imported document.
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_Certificado") = False
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_Timbrado") = False
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_FechaCumplimiento") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_NumeroCertificado") = 0
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_MotivoCancelacion") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_UUIDRelacionado") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_UUID") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_CadenaOriginalSAT") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_ImporteComercioExterior") = 0
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_ImporteIvaComercioExterior") = 0
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_MotivoTraslado") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_TipoComprobante32") = DBNull.Value
                        If IsDate(AplicationDate) Then
                            ' Only a date after 1 January 1900 sets payment method 2 and the
                            ' payment date; an unset Date (1 January of year 1) or exactly
                            ' 1900-01-01 leaves both fields as they were imported.
                            If AplicationDate > New Date(1900, 1, 1) Then
                                BookDocumentBAL.dtEnc.Rows(0)("Enc_MetodoPago") = 2
                                BookDocumentBAL.dtEnc.Rows(0)("Enc_FechaPago") = AplicationDate
                            End If
                        End If
                        BookDocumentBAL.dtEnc.Rows(0)("NumeroOperacion") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("CuentaOperacion") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("CuentaClienteEtiq") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_Eti_CuentaFisica") = DBNull.Value
                        BookDocumentBAL.dtEnc.Rows(0)("Enc_Eti_CuentaBanco") = DBNull.Value
                        ' Save runs only when a header row exists; with dtEnc empty or Nothing,
                        ' the method still returns True without saving anything.
                        BookDocumentBAL.Save()
                    End If
                End If
                Return True
            Catch ex As Exception
                ' Any failure, including one from Save, is written to the console and rethrown as
                ' a new exception that carries only the message text, so the original exception
                ' type is not passed on.
                Dim exceptionMessage As String = String.Format("Error al enviar operacion a facturas fijas. Detalle: {0}", ex.Message)
                Console.WriteLine(exceptionMessage)
                Throw New System.Exception(exceptionMessage)
            End Try
        End Function
#End Region


#Region " Métodos Públicos "

        ''' <summary>
        ''' Valida el archivo usando el XSD
        ''' </summary>
        Public Function IsCFDXmlValid(ByVal XSDString As String, ByVal XMLString As String, ByRef ResultMessage As String) As Boolean
            Try
                ' The result is kept in the fields m_IsXmlValid and m_XmlValidationMessage and not in locals, so calls to this
                ' method on one instance must not overlap.
                m_IsXmlValid = True ' True=Válido, False=No válido
                m_XmlValidationMessage = String.Empty

                ' The XML text is turned into UTF-8 bytes and read from memory; with XmlResolver
                ' cleared, the reader resolves no external resources.
                Reader = New XmlTextReader(New System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(XMLString)))
                Reader.XmlResolver = Nothing
                ' passing the xml
                Dim stream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(XSDString))
                Dim schema = New XmlSchema
                ' Problems that XmlSchema.Read reports to its handler go to the same
                ' ReaderValidationEventHandler, so they are counted as failures of the document
                ' being checked.
                schema = XmlSchema.Read(stream, AddressOf ReaderValidationEventHandler) ' passing the xsd to the schema

                '' configuring the new settings
                Dim settings As New XmlReaderSettings
                settings.ValidationType = ValidationType.Schema
                settings.Schemas.Add(schema)
                ' With a handler attached, schema violations are reported to it instead of being
                ' thrown, so reading goes on to the end and every message is collected.
                AddHandler settings.ValidationEventHandler, AddressOf ReaderValidationEventHandler

                '' creating the reader
                Dim objXMLReader As XmlReader
                ' The validating reader wraps the XmlTextReader, and the empty loop below reads
                ' every node so that validation covers the whole document.
                objXMLReader = XmlReader.Create(Reader, settings)

                '' reading
                While objXMLReader.Read()

                End While

                '' closing reader
                objXMLReader.Close()
                ' ResultMessage gets one line per reported problem, each ending in CR LF, and is
                ' empty when the document is valid.
                ResultMessage = m_XmlValidationMessage
                Return m_IsXmlValid
            Catch ex As UnauthorizedAccessException
                ' Exceptions are passed to the caller, for example the XmlException raised by
                ' malformed XML, which the handler does not receive; ResultMessage is then not
                ' assigned.
                Throw ex
            Catch ex As System.Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Accumulates the messages of one validation run; IsCFDXmlValid resets it at the start of
        ''' each call.
        ''' </summary>
        Private m_XmlValidationMessage As String

        ''' <summary>
        ''' Any call, whatever the severity, marks the current document invalid and appends the
        ''' message with a CR LF.
        ''' </summary>
        Private Sub ReaderValidationEventHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
            m_IsXmlValid = False
            m_XmlValidationMessage += e.Message & vbCrLf
        End Sub

#End Region

#Region " PrintRule "

        ''' <summary>
        ''' Builds the report data set from the serie found by FolioSeries and delegates to the
        ''' three-argument overload. Failures in this lookup are rethrown with a message, while
        ''' failures during rule matching in the other overload show a message box and give Nothing.
        ''' </summary>
        Public Function GetComprobantePrintRule(ComprobanteInfo As CLS_ComprobanteInfo) As CLS_PrintTemplateInfo
            Try

                Dim comprobanteBal = New CLS_ComprobanteBAL() With {
                    .ConnectionString = Me.ConnectionString
                }

                Dim SerieInfo As CLS_SerieInfo = New CLS_SerieBAL() With {
                    .ConnectionString = Me.ConnectionString
                }.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                ' A new CLS_ComprobanteBAL sharing this connection string builds the data set; its
                ' table and column names are what rule conditions must name.
                Dim ds As DataSet = comprobanteBal.GetReportDataSource(ComprobanteInfo, SerieInfo)

                Return GetComprobantePrintRule(ComprobanteInfo, SerieInfo, ds)

            Catch ex As Exception
                Dim msg = String.Format("Error al buscar la configuración del comprobante para la impresión. Detalle: {0}", ex.Message)
                Console.WriteLine(msg)

                Throw New Exception(msg)

            End Try

        End Function
        ''' <summary>
        ''' Rules are tried in list order, and only those with TemplateId &gt; 0 and at least one
        ''' condition count. Every condition of a rule must hold. A condition holds when any row of
        ''' the named table has the named field equal to the value, ignoring case; for example
        ''' "Customer.RFC" with value "x" holds if one Customer row has RFC "X". The template of the
        ''' first passing rule is returned, or Nothing if none passes.
        ''' </summary>
        Public Function GetComprobantePrintRule(ComprobanteInfo As CLS_ComprobanteInfo, SerieInfo As CLS_SerieInfo, ds As DataSet) As CLS_PrintTemplateInfo

            Dim templateInfo As CLS_PrintTemplateInfo = Nothing

            Dim continueRule As Boolean = True
            Dim conditionOk As Boolean = False

            ' Loaded outside the Try, so a failure loading the rules reaches the caller as an
            ' exception rather than a message box.
            Dim Rules = New CLS_PrintRuleBAL() With {
                .ConnectionString = Me.ConnectionString
            }.GetPrintRuleList()

            Try

                If Rules IsNot Nothing AndAlso Rules.Count > 0 Then

                    If ds IsNot Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables.Count > 0 Then


                        For Each itemRule As CLS_RuleInfo In Rules

                            If itemRule IsNot Nothing AndAlso itemRule.TemplateId > 0 AndAlso itemRule.Rules IsNot Nothing AndAlso itemRule.Rules.Count > 0 Then


                                ' Each rule starts as passing, and its conditions can only turn it
                                ' off.
                                continueRule = True

                                For Each item In itemRule.Rules

                                    conditionOk = False

                                    ' A condition with an empty name or value is skipped and
                                    ' leaves continueRule unchanged, so a rule whose conditions
                                    ' are all empty passes and its template is chosen.
                                    If Not String.IsNullOrEmpty(item.RuleFieldName) AndAlso Not String.IsNullOrEmpty(item.RuleFieldValue) Then

                                        '[Method].[Value]
                                        Dim method_value As String = item.RuleFieldName
                                        Dim arr = Split(method_value, ".")

                                        ' The name must split into exactly two parts on ".";
                                        ' "Customer.RFC" gives table Customer and field RFC, while
                                        ' "RFC" or "A.B.C" is skipped like an empty condition.
                                        If arr IsNot Nothing AndAlso arr.Length = 2 Then

                                            Dim table As String = arr(0) ' Distributor, Customer
                                            Dim field As String = arr(1) ' RFC, BusinessName, present_status
                                            Dim value As String = item.RuleFieldValue

                                            ' A missing table or column leaves conditionOk False,
                                            ' so the condition, and with it the rule, fails rather
                                            ' than being ignored.
                                            If ds.Tables.Contains(table) AndAlso ds.Tables(table).Columns.Contains(field) Then

                                                For Each row As DataRow In ds.Tables(table).Rows
                                                    ' Compares text forms without trimming, so " abc"
                                                    ' does not equal "abc"; a DBNull cell becomes an
                                                    ' empty string and cannot match the non-empty value.
                                                    If String.Compare(row(field).ToString, value, True) = 0 Then
                                                        conditionOk = True
                                                        Exit For
                                                    End If
                                                Next

                                            End If

                                            ' Once False, the flag stays False, and the Exit For
                                            ' below skips the rule's remaining conditions.
                                            continueRule = If(continueRule = False, False, conditionOk)

                                            'Se debe seguir con la siguiente regla
                                            If Not continueRule Then
                                                Exit For
                                            End If

                                        End If

                                    End If

                                Next

                            Else


                                ' Rules with TemplateId 0 or no conditions are skipped entirely
                                ' and never chosen.
                                Continue For

                            End If

                            If continueRule = True Then
                                ' Only the first passing rule's template is loaded; later rules
                                ' are not evaluated.
                                templateInfo = New CLS_PrintTemplateBAL() With {
                                    .ConnectionString = ConnectionString
                                }.GetPrintTemplate(itemRule.TemplateId)

                                Exit For
                            End If

                        Next

                    End If

                End If

            Catch ex As Exception
                ' Any exception while matching or loading the template shows a message box, and
                ' the method returns templateInfo as it stood, which is Nothing unless it was set
                ' before the failure.
                MessageBox.Show(String.Format("Error al buscar la configuración del comprobante para la impresión. Detalle: {0} (2)", ex.Message))
            End Try

            Return templateInfo

        End Function

        ''' <summary>
        ''' Same matching as GetComprobantePrintRule, but returns the matching rule itself with its
        ''' PrintTemplate filled in. It trims both sides before comparing, and it checks every
        ''' condition of a rule instead of stopping at the first failure.
        ''' </summary>
        Public Function GetComprobantePrintRuleEx([ComprobanteInfo] As CLS_ComprobanteInfo, [SerieInfo] As CLS_SerieInfo, [ds] As DataSet) As CLS_RuleInfo

            Dim RuleFound As CLS_RuleInfo = Nothing
            Dim [continue] As Boolean = False

            Try

                ' Loaded inside the Try, so a failure here shows the message box and gives
                ' Nothing; this CLS_PrintRuleBAL gets no ConnectionString, unlike the one in the
                ' other overload.
                Dim Rules = New CLS_PrintRuleBAL().GetPrintRuleList()

                If Rules IsNot Nothing AndAlso Rules.Count > 0 AndAlso ds IsNot Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables.Count > 0 Then

                    For Each itemRule As CLS_RuleInfo In Rules

                        If itemRule IsNot Nothing AndAlso itemRule.TemplateId > 0 AndAlso itemRule.Rules IsNot Nothing AndAlso itemRule.Rules.Count > 0 Then

                            ' Set only for rules that qualify; the AND over their conditions below
                            ' can only turn it off.
                            [continue] = True

                            For Each item In itemRule.Rules

                                Dim conditionOk = False

                                If Not String.IsNullOrEmpty(item.RuleFieldName) AndAlso Not String.IsNullOrEmpty(item.RuleFieldValue) Then

                                    '[Method].[Value]
                                    Dim method_value As String = item.RuleFieldName
                                    Dim arr = Split(method_value, ".")

                                    If arr IsNot Nothing AndAlso arr.Length = 2 Then

                                        Dim table As String = arr(0) ' Distributor, Customer
                                        Dim field As String = arr(1) ' RFC, BusinessName, present_status
                                        Dim value As String = item.RuleFieldValue

                                        If ds.Tables.Contains(table) AndAlso ds.Tables(table).Columns.Contains(field) Then

                                            For Each row As DataRow In ds.Tables(table).Rows
                                                ' Trims both sides, so a cell " ABC " matches "abc";
                                                ' a value of only spaces trims to "" and so matches
                                                ' a DBNull or blank cell.
                                                If String.Compare(row(field).ToString.Trim, value.Trim, True) = 0 Then
                                                    conditionOk = True
                                                    Exit For
                                                End If
                                            Next

                                        End If

                                        ' Conditions after a failed one are still evaluated, but
                                        ' they cannot bring the flag back to True.
                                        [continue] = If([continue] = False, False, conditionOk)

                                    End If

                                End If

                            Next

                        End If

                        ' For a rule skipped by the check above, [continue] is still False here,
                        ' because any earlier rule that ended True has already returned; skipped
                        ' rules therefore never match.
                        If [continue] Then
                            Dim templateBal = New CLS_PrintTemplateBAL()
                            ' The template is stored on the rule object taken from the list, and
                            ' that same object is returned.
                            itemRule.PrintTemplate = templateBal.GetPrintTemplate(itemRule.TemplateId)
                            RuleFound = itemRule
                            Return RuleFound
                        End If

                    Next

                End If

                If [continue] = False Then
                    RuleFound = Nothing
                End If

            Catch ex As Exception
                ' Same message as the other overload, so the caller cannot tell from it which
                ' overload failed.
                MessageBox.Show(String.Format("Error al buscar la configuración del comprobante para la impresión. Detalle: {0} (2)", ex.Message))
            End Try

            Return RuleFound

        End Function

#End Region


#Region " Relacionar Comprobantes "

        ''' <summary>
        ''' For a comprobante with an operation and a version other than 3.0 or 3.2, this
        ''' regenerates the CFD from the operation, using the stored folio number and invoice date.
        ''' It carries over the stored record's print, cancel, send, creation and SAT report fields
        ''' and its Id, and returns the DAO Update result. With OperationId of 0 or less, or no
        ''' operation found, no Return runs and the function yields 0.
        ''' </summary>
        Public Function ResignComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Try

                If ComprobanteInfo IsNot Nothing Then
                    If ComprobanteInfo.OperationId > 0 Then

                        If ComprobanteInfo.Version <> "3.0" AndAlso ComprobanteInfo.Version <> "3.2" Then
                            ' Unlike the print-rule path, the serie is looked up by both series
                            ' and folio number.
                            Dim SerieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerieFolio(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                            Dim operacionBal As New CLS_OperacionBAL()
                            Dim operacionInfo As CLS_OperacionInfo = operacionBal.GetOperacion(SerieInfo, ComprobanteInfo.OperationId)
                            If operacionInfo IsNot Nothing Then
                                If operacionInfo.Id > 0 Then
                                    operacionInfo.FolioNumber = ComprobanteInfo.FolioNumber
                                    operacionInfo.InvoiceDate = ComprobanteInfo.InvoiceDate
                                    operacionInfo.Serie = SerieInfo
                                    ' The regenerated comprobante is a new object; only the fields
                                    ' assigned below come from the stored one, and copying Id
                                    ' makes the update refer to the stored record.
                                    Dim comprobanteInfoEx As CLS_ComprobanteInfo = operacionBal.CreateCfdWithLorvavexLibrary2(operacionInfo, Nothing, False, False, False)
                                    comprobanteInfoEx.Impresiones = ComprobanteInfo.Impresiones
                                    comprobanteInfoEx.IsCancelled = ComprobanteInfo.IsCancelled
                                    comprobanteInfoEx.IsSent = ComprobanteInfo.IsSent
                                    comprobanteInfoEx.CancelledOn = ComprobanteInfo.CancelledOn
                                    comprobanteInfoEx.CreatedOn = ComprobanteInfo.CreatedOn
                                    comprobanteInfoEx.SatReport = ComprobanteInfo.SatReport
                                    comprobanteInfoEx.Id = ComprobanteInfo.Id
                                    Return (New CLS_ComprobanteDAO()).Update(comprobanteInfoEx)
                                End If
                            End If
                        Else
                            ' Thrown inside the Try, so the caller receives it wrapped in the
                            ' reused-folio message below.
                            Throw New Exception("Solo se puede hacer para versiones diferentes a la 3.0/3.2")
                        End If
                    End If
                Else
                    Throw New Exception("Debe especificar los datos del Comprobante a Relacionar")
                End If

            Catch ex As Exception
                Dim exMsg = String.Format("Error al cambiar folio reutilizado. Detalle: {0}", ex.Message)
                Console.WriteLine(exMsg)
                Throw New System.Exception(exMsg)
            End Try
        End Function

#End Region

#Region "Rpt QRCode"

        ''' <summary>
        ''' Uses the server, database and credentials from the global CONFIG for the report tables.
        ''' </summary>
        Public Sub LoadQRCodeParameters(ByVal RPT As ReportDocument, ByVal ComprobanteInfo As CLS_ComprobanteInfo)

            LoadQRCodeParameters(RPT, ComprobanteInfo, New CLS_DatabaseConnectionInfo() With {
                .Server = CONFIG.Server,
                .Database = CONFIG.DbSystem,
                .UserName = CONFIG.Username,
                .Password = CONFIG.Password
            })

        End Sub

        ''' <summary>
        ''' The QR code is built and inserted first. Then every report table that has a database
        ''' name is pointed at the given connection, and finally any of the known parameters that
        ''' the report defines is filled. With ComprobanteInfo Nothing nothing happens; with
        ''' ConnectionInfo Nothing the tables keep their stored logon.
        ''' </summary>
        Public Sub LoadQRCodeParameters(ByVal RPT As ReportDocument, ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal ConnectionInfo As CLS_DatabaseConnectionInfo)
            Try
                If ComprobanteInfo IsNot Nothing Then

                    Call New CLS_QRCodeBAL() With {
                        .ConnectionString = Me.ConnectionString
                    }.BuildAndInsertQRCode(ComprobanteInfo)

                    Dim MinetraConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo

                    If ConnectionInfo IsNot Nothing Then
                        MinetraConnectionInfo.ServerName = ConnectionInfo.Server
                        MinetraConnectionInfo.DatabaseName = ConnectionInfo.Database
                        MinetraConnectionInfo.UserID = ConnectionInfo.UserName
                        MinetraConnectionInfo.Password = ConnectionInfo.Password
                        ' An empty user name switches to integrated security instead of a SQL
                        ' login.
                        MinetraConnectionInfo.IntegratedSecurity = String.IsNullOrEmpty(ConnectionInfo.UserName)

                        Dim CrystalTables As Tables = RPT.Database.Tables
                        Dim CrystalTable As CrystalDecisions.CrystalReports.Engine.Table

                        For Each CrystalTable In CrystalTables

                            ' Tables whose logon has no database name keep their stored connection
                            ' and location.
                            If Not String.IsNullOrEmpty(CrystalTable.LogOnInfo.ConnectionInfo.DatabaseName) Then
                                Dim tLoginInfo As TableLogOnInfo = CrystalTable.LogOnInfo

                                tLoginInfo.ConnectionInfo = MinetraConnectionInfo
                                CrystalTable.ApplyLogOnInfo(tLoginInfo)

                                ' Takes the part after the last dot, so "OldDb.dbo.Factura" gives
                                ' "Factura" and becomes "NewDb.dbo.Factura"; a location without a
                                ' dot is left unchanged.
                                Dim fileName As String = IIf(CrystalTable.Location.Contains("."), CrystalTable.Location.Substring(CrystalTable.Location.LastIndexOf(".") + 1), CrystalTable.Location)

                                If CrystalTable.Location.Contains(".") Then
                                    CrystalTable.Location = String.Format("{0}.dbo.{1}", MinetraConnectionInfo.DatabaseName, fileName)
                                End If

                                ' After the location change, the server, user, password and
                                ' integrated-security values are set again on the table's own
                                ' logon info.
                                CrystalTable.LogOnInfo.ConnectionInfo.ServerName = MinetraConnectionInfo.ServerName
                                CrystalTable.LogOnInfo.ConnectionInfo.UserID = MinetraConnectionInfo.UserID
                                CrystalTable.LogOnInfo.ConnectionInfo.Password = MinetraConnectionInfo.Password
                                CrystalTable.LogOnInfo.ConnectionInfo.IntegratedSecurity = String.IsNullOrEmpty(MinetraConnectionInfo.UserID)

                            End If

                        Next
                    End If

                    ' Each parameter is set only when the report defines it, so one routine serves
                    ' reports with different parameter sets; Tabla is always 0.
                    If RPT.ParameterFields.Count > 0 Then
                        If RPT.ParameterFields("ComprobanteId") IsNot Nothing Then
                            RPT.SetParameterValue("ComprobanteId", ComprobanteInfo.Id)
                        End If

                        If RPT.ParameterFields("Book_Id") IsNot Nothing Then
                            RPT.SetParameterValue("Book_Id", ComprobanteInfo.ComprobanteBookId)
                        End If

                        If RPT.ParameterFields("Operacion_Id") IsNot Nothing Then
                            RPT.SetParameterValue("Operacion_Id", ComprobanteInfo.OperationId)
                        End If

                        If RPT.ParameterFields("Operacion_BookId") IsNot Nothing Then
                            RPT.SetParameterValue("Operacion_BookId", ComprobanteInfo.OperationBookId)
                        End If

                        If RPT.ParameterFields("Tabla") IsNot Nothing Then
                            RPT.SetParameterValue("Tabla", 0)
                        End If

                        If RPT.ParameterFields("Operacion_RFCrefer") IsNot Nothing Then
                            RPT.SetParameterValue("Operacion_RFCrefer", ComprobanteInfo.ReceptorRfc)
                        End If

                    End If

                End If
            Catch ex As Exception
                ' Failures from building the QR code, repointing tables or setting parameters all
                ' reach the caller with this one message.
                Dim exceptionMessage As String = String.Format("Error al cargar los QRCodes. Detalle: {0}", ex.Message)
                Console.WriteLine(exceptionMessage)
                Throw New Exception(exceptionMessage)
            End Try
        End Sub

#End Region

        Public Function GetComprobantesEmitidos_ByFolioNumber(ByVal FolioNumber As Integer) As DataTable
            ' A new DAO is created on every call and stored in m_ComprobanteDAO, replacing any
            ' earlier instance.
            m_ComprobanteDAO = New CLS_ComprobanteDAO()
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable_ByFolioNumber(FolioNumber)
        End Function

#Region " Guardar el XML con el Mismo Nombre Original "

        ''' <summary>
        ''' The name starts as "[EmisorRFC]Serie-Folio", for example "[RFC]A-15". The configured
        ''' format, when not blank, replaces it, and the original import file name, when kept and
        ''' found, replaces both. On any exception a message box is shown and the String.Empty
        ''' assigned at the start is returned.
        ''' </summary>
        Public Function GetComprobanteOutputFileName(ComprobanteInfo As CLS_ComprobanteInfo) As String

            GetComprobanteOutputFileName = String.Empty

            Try

                Dim outputFile As String = String.Format("[{0}]{1}-{2}", ComprobanteInfo.EmisorRFC, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)

                ' The general configuration is loaded on first use and kept in the global for
                ' later calls.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                End If

                If gGeneralConfig IsNot Nothing Then

                    If Not (gGeneralConfig.FormatOutputName.Trim = String.Empty) Then

                        Dim FormatName = gGeneralConfig.FormatOutputName

                        Dim dsCFD As DataSet = GetComprobanteDataSource(ComprobanteInfo)

                        '' Agregar datos de impuestos trasladados para completar operaciones
                        Dim dtImportados As DataTable = GetOperationDataTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                        ' The operation table is added only while the data set has no table named
                        ' CFDI_Impuesto, so the format variables can also draw on operation data.
                        If Not dtImportados Is Nothing Then
                            If Not dsCFD.Tables.Contains("CFDI_Impuesto") Then
                                dsCFD.Tables.Add(dtImportados)
                            End If
                        End If

                        Dim p_outputFile As String = ReplaceVariables(dsCFD, FormatName)

                        outputFile = DeleteCharactersFromFile(p_outputFile)

                    End If

                End If

                ' Checked after the format step, so a stored import file name wins over both the
                ' default and the formatted name.
                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ConservaNombreOriginal = True Then

                    'Buscar el UUID en la lista de comprobante importados, si existe cambiar el nombre a
                    'como lo tenia el archivo de donde se importo al Sistema
                    Dim dt As DataTable = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.GetImportCFDXMLTableByUUID(ComprobanteInfo.UUID)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Only the first row found for the UUID is used.
                        outputFile = dt.Rows(0)("file_name").ToString()
                        Dim file_upper As String = outputFile.ToUpper()
                        Dim file_indexOf As Integer = file_upper.IndexOf(".XML")
                        ' Cuts at the first ".XML" in any case, e.g. "factura.xml" becomes
                        ' "factura". A stored name without ".xml" is kept as is.
                        If file_indexOf >= 0 Then
                            outputFile = outputFile.Substring(0, file_indexOf)
                        End If
                    End If

                End If

                Return outputFile

            Catch ex As Exception
                MessageBox.Show("No es posible generar el nombre del archivo para guardar el XML del comprobante. Detalle: " + ex.Message)
            End Try

        End Function


#End Region

#Region " Verificar en el SAT "

        ''' <summary>
        ''' Asks the SAT consultation service about a CFDI. It returns True for any status other
        ''' than cancelled, and False when cancelled, when the service returns Nothing, or after an
        ''' error, which is shown in a message box.
        ''' </summary>
        Public Function EsVigenteAnteSAT(ByVal RFCEmisor As String, RFCReceptor As String, ByVal Total As Double, ByVal UUID As String) As Boolean

            Dim EsVigente As Boolean = False

            Try

                Using client = New Facturak.ConsultaCFDI.ConsultaCFDIServiceClient()

                    ' The Double total becomes a Decimal and is formatted with ten integer and six
                    ' decimal digits; for example, 1160.5 becomes "0000001160.500000".
                    Dim tot As Decimal = Convert.ToDecimal(Total)

                    'Call Service
                    Dim expresion = String.Format(
                                    "?&re={0}&rr={1}&tt={2}&id={3}",
                                    RFCEmisor.Replace("-", ""),
                                    RFCReceptor.Replace("-", ""),
                                    tot.ToString("0000000000.000000"),
                                    UUID
                                )

                    Dim resultAcuse = client.Consulta(expresion)

                    If resultAcuse IsNot Nothing Then
                        ' Trimmed and upper-cased before comparing, so " cancelado " counts as
                        ' cancelled and any other text, such as "Vigente", as valid.
                        If resultAcuse.Estado.Trim().ToUpper = "CANCELADO" Then
                            EsVigente = False
                        Else
                            EsVigente = True
                        End If
                    End If

                End Using

            Catch ex As Exception
                MessageBox.Show(ex.Message, "W3Fin", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            Return EsVigente

        End Function

        ''' <summary>
        ''' Builds the same query as EsVigenteAnteSAT, with hyphens removed from both RFCs and the
        ''' total zero-padded. It returns the service's status trimmed and upper-cased, or an empty
        ''' string when there is no result or an error occurred.
        ''' </summary>
        Public Function EstatusAnteSAT(ByVal RFCEmisor As String, RFCReceptor As String, ByVal Total As Double, ByVal UUID As String) As String

            Dim estatusCFDI As String = String.Empty

            ' The value is cast to SecurityProtocolType and assigned through ServicePointManager,
            ' a process-wide setting that stays in effect for connections opened later anywhere in
            ' the process.
            Dim E3072 As Integer = 3072
            Try

                'Necesario para conectar con el SAT
                System.Net.ServicePointManager.SecurityProtocol = DirectCast(E3072, System.Net.SecurityProtocolType)
                Using client = New Facturak.ConsultaCFDI.ConsultaCFDIServiceClient()

                    'Call Service
                    Dim expresion = String.Format(
                                "?&re={0}&rr={1}&tt={2}&id={3}",
                                RFCEmisor.Replace("-", ""),
                                RFCReceptor.Replace("-", ""),
                                Convert.ToDecimal(Total).ToString("0000000000.000000"),
                                UUID
                            )

                    Dim resultAcuse = client.Consulta(expresion)
                    If resultAcuse IsNot Nothing Then

                        ' For example, a status of " Vigente " is returned as "VIGENTE"; a Nothing
                        ' Estado raises an error, which is shown and leaves the empty result.
                        estatusCFDI = resultAcuse.Estado.Trim().ToUpper()

                    End If

                End Using

            Catch ex As Exception
                MessageBox.Show(ex.Message, "W3Fin", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            Return estatusCFDI

        End Function

#End Region

#Region " Comprobante QR Code "

        Public Function ExtraerQRDeImagenesDePDF(fileName As String) As String
            Return String.Empty
        End Function

#End Region

    End Class

End Namespace
