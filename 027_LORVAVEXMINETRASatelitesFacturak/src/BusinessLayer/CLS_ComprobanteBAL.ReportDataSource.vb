' Builds the data sets that CFDI invoice reports are rendered from. GetComprobanteDataSource turns
' a CLS_ComprobanteInfo into a one-row "Comprobante" table. It then parses the comprobante's XML,
' with addenda and complementos removed, into more tables in the same set, and for a version 3.3
' Complemento it copies the stamp fields onto the Complemento row. The two-argument
' GetReportDataSource loads the book document for the operation and adds its header, detail and
' the customs table from GetBookDetailInfoAduanera to that set. It then runs the calculation
' passes and writes the result as XML under the temp directory. The other overload gathers
' company, comprobante, document and detail tables into an "Informe" set, and the remaining
' functions are lookups through m_ComprobanteDAO and CLS_BookDataset.
Imports System.IO
Imports System.Xml

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL
        ' Constants this class reads whose declarations the first commit lacks. Types, CFDI versions, the operation's
        ' filter, the temporary folder (the one eFacturas sets), the received CFDs' series, the SendGrid server and the
        ' customs table (the one GetBookDetailInfoAduanera creates) hold the values their uses need; the ones still
        ' holding their own name stand nowhere in the repository (README, eFacturasCore).
        Private Const DataTypeDecimal As String = "System.Decimal"
        Private Const DataTypeString As String = "System.String"
        Private Const DefaultNomenclaturaFolioBanco As String = "DefaultNomenclaturaFolioBanco"
        Private Const FD_Comprobante_Observaciones As String = "FD_Comprobante_Observaciones"
        Private Const FD_Maestra As String = "FD_Maestra"
        ''' <summary>
        ''' A Const may only take a constant expression, so this line compiles only while
        ''' CLS_ReceivedComprobanteBAL.DefaultSerie is itself a constant.
        ''' </summary>
        Private Const FacturasRecibidasSerie As String = CLS_ReceivedComprobanteBAL.DefaultSerie
        Private Const gCFD32 As String = "3.2"
        Private Const gCFDI33 As String = "3.3"
        Private Const gCFDI40 As String = "4.0"
        Private Const lcDigitalSeal As String = "lcDigitalSeal"
        Private Const lcEmisorClave As String = "lcEmisorClave"
        Private Const lcIsCancelled As String = "lcIsCancelled"
        Private Const lcOriginalString As String = "lcOriginalString"
        Private Const lcRegimenFiscal As String = "lcRegimenFiscal"
        Private Const lc_BookDetailTableName As String = "lc_BookDetailTableName"
        Private Const lc_CertificateSerialNumber As String = "lc_CertificateSerialNumber"
        ''' <summary>
        ''' This is appended to ApplicationDirectory when TempDirectory is empty. It starts and ends
        ''' with a backslash, so a directory written without a trailing separator still joins
        ''' cleanly: "App" becomes "App\_tmp\".
        ''' </summary>
        Private Const lc_DefaultTempDirName As String = "\_tmp\"
        Private Const lc_EmisorRFC As String = "lc_EmisorRFC"
        Private Const lc_FechaTimbrado As String = "lc_FechaTimbrado"
        Private Const lc_FolioApprovalNumber As String = "lc_FolioApprovalNumber"
        Private Const lc_FolioApprovalYear As String = "lc_FolioApprovalYear"
        Private Const lc_FolioNumber As String = "lc_FolioNumber"
        Private Const lc_FolioSeries As String = "lc_FolioSeries"
        Private Const lc_HeaderTableName As String = "lc_HeaderTableName"
        ''' <summary>
        ''' This is the filter given to CLS_BookDataset, with {0} filled by the integer OperationId.
        ''' For example, 57 gives "NUM_DOC = 57", so the value goes in unquoted.
        ''' </summary>
        Private Const lc_HeaderWHERECondition As String = "NUM_DOC = {0}"
        Private Const lc_InvoiceDate As String = "lc_InvoiceDate"
        ''' <summary>
        ''' This is the name the customs table is given when it is added to the report data set. It
        ''' matches the name GetBookDetailInfoAduanera already assigns.
        ''' </summary>
        Private Const lc_NameAduanera As String = "AduaneraDetalle"
        Private Const lc_OperationId As String = "lc_OperationId"
        Private Const lc_ReceptorRfc As String = "lc_ReceptorRfc"
        Private Const lc_TempReportDataSourceTemplate As String = "lc_TempReportDataSourceTemplate"
        Private Const lc_ToTax As String = "lc_ToTax"
        Private Const lc_TokenSeparator As String = "lc_TokenSeparator"
        Private Const lc_UUID As String = "lc_UUID"
        ''' <summary>
        ''' The same key names the Version column of the local Comprobante table and is used to read
        ''' the Version column of the XML-derived Complemento table.
        ''' </summary>
        Private Const lc_Version As String = "Version"
        ''' <summary>
        ''' Versions "2.0" and "2.2" select the fixed fiscal regime text, while "3.3" is compared
        ''' against the Complemento row's version.
        ''' </summary>
        Private Const lc_Version20 As String = "2.0"
        Private Const lc_Version22 As String = "2.2"
        Private Const lc_Versión33 As String = "3.3"
        Private Const lc_subTotal As String = "lc_subTotal"
        Private Const lc_textLetraTotal As String = "lc_textLetraTotal"
        Private Const lc_txtcodigo As String = "lc_txtcodigo"
        Private Const lc_txtdescq As String = "lc_txtdescq"
        Private Const lc_txtinfo2 As String = "lc_txtinfo2"
        ''' <summary>
        ''' A Shared ReadOnly field is assigned once, when the class is first initialised, so later
        ''' changes to CLS_Email.LorvavexSmtpServer are not seen through this field.
        ''' </summary>
        Private Shared ReadOnly strSG As String = LORVAVEX.EVRERA.BusinessLayer.CLS_Email.LorvavexSmtpServer

        ''' <summary>
        ''' Asks whatever DAO m_ComprobanteDAO holds at call time to find the comprobante by series
        ''' and folio, using both the local and the remote connection strings. It returns the found
        ''' object, or Nothing when the DAO finds none. The one-argument GetReportDataSource
        ''' replaces that field with a new CLS_ComprobanteDAO.
        ''' </summary>
        Public Function ExisteComprobanteConcentradorInfo(ByVal ComprobanteInfo As CLS_ComprobanteInfo, conStringLocal As String, conStringRemote As String) As CLS_ComprobanteInfo
            Try

                Dim lComprobanteInfo As CLS_ComprobanteInfo = m_ComprobanteDAO.GetComprobanteBySerieFolioConcentrador(ComprobanteInfo, conStringLocal, conStringRemote)
                If lComprobanteInfo IsNot Nothing Then Return lComprobanteInfo
                Return Nothing

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns a DataSet named "Facturak". It holds the single-row "Comprobante" table built
        ''' from ComprobanteInfo plus copies of every table that DataSet.ReadXml infers from the
        ''' reduced CFD XML. Any exception is rethrown as a new Exception that carries only the
        ''' original message.
        ''' </summary>
        Public Function GetComprobanteDataSource(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As DataSet


            Dim DataSource As DataSet
            Dim dtComprobante As DataTable
            Dim ComprobanteRow As DataRow

            Dim dsXMLinfo As DataSet
            Dim strCFDXMLBackup As String = Nothing

            Try

                dtComprobante = New DataTable("Comprobante")

                ' Each column is named by one of the class constants. The report and the later
                ' lookups address these columns by those exact strings, so renaming a constant
                ' renames the column.
                dtComprobante.Columns.Add(lc_OperationId, GetType(Integer))
                dtComprobante.Columns.Add(lc_CertificateSerialNumber, GetType(String))
                dtComprobante.Columns.Add(lcDigitalSeal, GetType(String))
                dtComprobante.Columns.Add(lc_FolioApprovalNumber, GetType(Integer))
                dtComprobante.Columns.Add(lc_FolioNumber, GetType(String))
                dtComprobante.Columns.Add(lc_FolioApprovalYear, GetType(Integer))
                dtComprobante.Columns.Add(lc_FolioSeries, GetType(String))
                dtComprobante.Columns.Add(lc_InvoiceDate, GetType(Date))
                dtComprobante.Columns.Add(lcIsCancelled, GetType(Boolean))
                dtComprobante.Columns.Add(lcOriginalString, GetType(String))
                dtComprobante.Columns.Add(lc_UUID, GetType(String))
                dtComprobante.Columns.Add(lc_FechaTimbrado, GetType(String))
                dtComprobante.Columns.Add(lcEmisorClave, GetType(String))
                dtComprobante.Columns.Add(lcRegimenFiscal, GetType(String))
                dtComprobante.Columns.Add(lc_textLetraTotal, GetType(String))
                ' This column is typed Object rather than String, so it accepts whatever
                ' ComprobanteInfo.Version holds without a type conversion.
                dtComprobante.Columns.Add(lc_Version, GetType(Object))
                dtComprobante.Columns.Add(lc_EmisorRFC, GetType(String))
                dtComprobante.Columns.Add(lc_ReceptorRfc, GetType(String))



                ' Only one row is ever added. The fiscal regime and total-in-words columns are
                ' filled below, after this block of plain copies.
                ComprobanteRow = dtComprobante.NewRow

                ComprobanteRow.Item(lc_OperationId) = ComprobanteInfo.OperationId
                ComprobanteRow.Item(lc_CertificateSerialNumber) = ComprobanteInfo.CertificateSerialNumber
                ComprobanteRow.Item(lcDigitalSeal) = ComprobanteInfo.DigitalSeal
                ComprobanteRow.Item(lc_FolioApprovalNumber) = ComprobanteInfo.FolioApprovalNumber
                ComprobanteRow.Item(lc_FolioNumber) = ComprobanteInfo.FolioNumber
                ComprobanteRow.Item(lc_FolioApprovalYear) = ComprobanteInfo.FolioApprovalYear
                ComprobanteRow.Item(lc_FolioSeries) = ComprobanteInfo.FolioSeries
                ComprobanteRow.Item(lc_InvoiceDate) = ComprobanteInfo.InvoiceDate
                ComprobanteRow.Item(lcIsCancelled) = ComprobanteInfo.IsCancelled
                ComprobanteRow.Item(lcOriginalString) = ComprobanteInfo.OriginalString
                ComprobanteRow.Item(lc_UUID) = ComprobanteInfo.UUID
                ComprobanteRow.Item(lc_FechaTimbrado) = ComprobanteInfo.FechaTimbrado
                ComprobanteRow.Item(lcEmisorClave) = ComprobanteInfo.EmisorClave
                ComprobanteRow.Item(lc_Version) = ComprobanteInfo.Version
                ComprobanteRow.Item(lc_EmisorRFC) = ComprobanteInfo.EmisorRFC
                ComprobanteRow.Item(lc_ReceptorRfc) = ComprobanteInfo.ReceptorRfc

                ' A Version of "2.0", "2.2", Nothing or "" gets the fixed regime text. Any other
                ' value, for example "3.3" or "4.0", loads the general configuration through this
                ' class's ConnectionString.
                If ComprobanteInfo.Version = lc_Version20 OrElse ComprobanteInfo.Version = lc_Version22 OrElse String.IsNullOrEmpty(ComprobanteInfo.Version) Then
                    ComprobanteRow.Item(lcRegimenFiscal) = "601 General de Ley Personas Morales"
                Else
                    Dim GeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}).LoadGeneralConfiguracion

                    ' If RegimenFiscal is DBNull, the column stays null. If
                    ' LoadGeneralConfiguracion returns Nothing, the property access throws, and
                    ' the Catch below rewraps the error.
                    If Not IsDBNull(GeneralConfig.RegimenFiscal) Then ComprobanteRow.Item(lcRegimenFiscal) = GeneralConfig.RegimenFiscal
                End If


                ' The text is produced by Functions.NumeroALetra from ComprobanteInfo.Total, not
                ' from any value in the XML.
                ComprobanteRow.Item(lc_textLetraTotal) = CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(ComprobanteInfo.Total)

                dtComprobante.Rows.Add(ComprobanteRow)

                DataSource = New DataSet("Facturak")

                DataSource.Tables.Add(dtComprobante)

                Dim oAddendaBAL As New CLS_AddendaBAL
                ' The removals below are given ComprobanteInfo itself. The XML kept here is
                ' written back into CFDXML when the function ends, even on error, so the caller's
                ' object ends with its original XML while the data set is read from the reduced one.
                strCFDXMLBackup = ComprobanteInfo.CFDXML

                ' If CFDXML is Nothing, the Trim call throws. The backup is then Nothing too, so
                ' the Finally block writes nothing back.
                If Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML.Trim) Then
                    If oAddendaBAL.CFDXMLAlreadyHasAddenda(ComprobanteInfo.CFDXML) Then
                        oAddendaBAL.RemoveAddendaNode(ComprobanteInfo)
                    End If
                End If

                ' The complementos node is stripped after the addenda. The tables read below
                ' therefore come from the XML with both removed.
                Dim ioXMLBAL As New Facturak.Business.CLS_IoXMLBAL
                If Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML.Trim) Then
                    ioXMLBAL.RemoveComplementosNode(ComprobanteInfo)
                End If

                dsXMLinfo = New DataSet("XMLinfo")
                Dim swXMLinfo = New StringReader(ComprobanteInfo.CFDXML)

                If swXMLinfo IsNot Nothing Then
                    ' XML is read only when it is not blank. With DtdProcessing.Prohibit, a
                    ' DOCTYPE raises an XmlException, and a Nothing resolver means no external
                    ' resources are loaded. ReadXml infers one table per repeating element type.
                    If ComprobanteInfo.CFDXML.Trim <> String.Empty Then dsXMLinfo.ReadXml(XmlReader.Create(swXMLinfo, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}))

                End If

                If dsXMLinfo IsNot Nothing Then
                    If dsXMLinfo.Tables.Count > 0 Then
                        'Se copian las tablas del XML generado por el proveedor de timbre anexandolas al 
                        'DataSource actual
                        Dim dtXML As DataTable
                        ' One counter serves every clash, so suffixes go 1, 2, 3 in the order
                        ' clashes are met. The XML root "Comprobante" meets the local table of
                        ' that name and becomes "Comprobante1", and a second clash would get "2".
                        Dim iCtr As Integer = 1

                        For Each dtXML In dsXMLinfo.Tables
                            If dtXML IsNot Nothing Then
                                If DataSource.Tables.Contains(dtXML.TableName) Then
                                    dtXML.TableName = dtXML.TableName & iCtr
                                    iCtr += 1
                                End If
                                ' A renamed table whose new name is also taken is skipped. Copy is
                                ' used because a DataTable can belong to only one DataSet, and
                                ' relations defined on dsXMLinfo are not carried over.
                                If Not DataSource.Tables.Contains(dtXML.TableName) Then
                                    DataSource.Tables.Add(dtXML.Copy)
                                End If
                            End If
                        Next
                    End If
                End If

                ' The block runs only when Complemento exists, has a row, and its first row's
                ' Version is "3.3". If the Version column is missing, the indexer throws and the
                ' outer Catch rewraps the error.
                If DataSource.Tables.Contains("Complemento") _
            AndAlso DataSource.Tables("Complemento").Rows.Count > 0 _
            AndAlso DataSource.Tables("Complemento").Rows(0).Item(lc_Version) = lc_Versión33 Then

                    Dim desglosePago As Decimal = 0
                    Dim version As Object = 0
                    Dim rfcProveedor As String = String.Empty
                    Dim leyenda As Object = String.Empty
                    Dim selloSAT As Object = String.Empty
                    Dim numeroCertificadoSat As Object = String.Empty
                    Dim fechaHoraCertificacionString As Object = String.Empty
                    Dim selloCFDI As Object = String.Empty
                    Dim serieCFDI As Object = String.Empty
                    Dim UUIDRelacionado As String = String.Empty
                    Dim sinImpuestos As Object = String.Empty
                    Dim conImpuestos As Object = String.Empty
                    Dim banderas As Object = String.Empty
                    Dim UUID As Object = String.Empty
                    Dim noCertificadoCFDI As Object = String.Empty


                    ' Each value comes only from row 0 of TimbreFiscalDigital, and only if that
                    ' column exists; otherwise it keeps its default of 0 or "". ToString turns
                    ' DBNull into "". CDec throws on DBNull or non-numeric text, and any present
                    ' column on an empty table makes Rows(0) throw.
                    If DataSource.Tables.Contains("TimbreFiscalDigital") Then
                        desglosePago = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("desglosepago"), CDec(DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("desglosepago")), Decimal.Zero)
                        rfcProveedor = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("RfcProvCertif"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("RfcProvCertif").ToString, String.Empty)
                        leyenda = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("leyendasFisc"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("leyendasFisc").ToString, String.Empty)
                        selloSAT = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("selloSAT"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("selloSAT").ToString(), String.Empty)
                        numeroCertificadoSat = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("noCertificadoSAT"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("noCertificadoSAT").ToString, String.Empty)
                        fechaHoraCertificacionString = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("fechaTimbrado"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("fechaTimbrado").ToString, String.Empty)
                        selloCFDI = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("selloCFD"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("selloCFD").ToString, String.Empty)
                        serieCFDI = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("Serie"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("Serie").ToString, String.Empty)
                        sinImpuestos = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("sinImpuestos"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("sinImpuestos").ToString, String.Empty)
                        conImpuestos = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("ConImp"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("ConImp").ToString, String.Empty)
                        banderas = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("banderas"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("banderas").ToString, String.Empty)
                        UUID = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("UUID"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("UUID").ToString, String.Empty)
                        version = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("version"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("version").ToString, String.Empty)
                        noCertificadoCFDI = If(DataSource.Tables("TimbreFiscalDigital").Columns.Contains("noCertificadoCFDI"), DataSource.Tables("TimbreFiscalDigital").Rows(0).Item("noCertificadoCFDI").ToString, String.Empty)
                    End If

                    ' Only the first DoctoRelacionado row is read, so with several related
                    ' documents just one UUID reaches the report.
                    If DataSource.Tables.Contains("DoctoRelacionado") Then
                        UUIDRelacionado = If(DataSource.Tables("DoctoRelacionado").Columns.Contains("UUIDRelacionado"), DataSource.Tables("DoctoRelacionado").Rows(0).Item("UUIDRelacionado").ToString, String.Empty)
                    End If

                    ' This adds five tables with no columns and no rows. Tables.Add(name) throws
                    ' DuplicateNameException if the XML already produced a table with one of these
                    ' names.
                    DataSource.Tables.Add("TablaAdicional1")
                    DataSource.Tables.Add("TablaAdicional2")
                    DataSource.Tables.Add("TablaAdicional3")
                    DataSource.Tables.Add("TablaAdicional4")
                    DataSource.Tables.Add("TablaAdicional5")

                    ' This is always true at this point because of the outer condition. It adds 15
                    ' columns, and Columns.Add throws if Complemento already has a column with one
                    ' of these exact names.
                    If DataSource.Tables.Contains("Complemento") Then
                        DataSource.Tables("Complemento") _
                    .Columns.Add("desglosepago", GetType(Decimal))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("RfcProvCertif", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("leyendasFisc", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("selloSAT", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("noCertificadoSAT", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("fechaTimbrado", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("selloCFD", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("Serie", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("UUIDRelacionado", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("sinImpuestos", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("ConImp", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("banderas", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("UUID", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("version", GetType(String))
                        DataSource.Tables("Complemento") _
                    .Columns.Add("noCertificadoCFDI", GetType(String))

                        ' Only row 0 receives the values. Any further Complemento rows keep DBNull
                        ' in the new columns.
                        If DataSource.Tables("Complemento").Rows.Count > 0 Then

                            'se agrega la matriz de valores existentes del
                            'xml de facturak (si existiera)
                            DataSource.Tables("Complemento").Rows(0).Item("RfcProvCertif") = rfcProveedor
                            DataSource.Tables("Complemento").Rows(0).Item("desglosepago") = desglosePago
                            DataSource.Tables("Complemento").Rows(0).Item("leyendasFisc") = leyenda
                            DataSource.Tables("Complemento").Rows(0).Item("selloSAT") = selloSAT
                            DataSource.Tables("Complemento").Rows(0).Item("noCertificadoSAT") = numeroCertificadoSat
                            DataSource.Tables("Complemento").Rows(0).Item("fechaTimbrado") = fechaHoraCertificacionString
                            DataSource.Tables("Complemento").Rows(0).Item("selloCFD") = selloCFDI
                            DataSource.Tables("Complemento").Rows(0).Item("Serie") = serieCFDI
                            DataSource.Tables("Complemento").Rows(0).Item("UUIDRelacionado") = UUIDRelacionado
                            DataSource.Tables("Complemento").Rows(0).Item("sinImpuestos") = sinImpuestos
                            DataSource.Tables("Complemento").Rows(0).Item("ConImp") = conImpuestos
                            DataSource.Tables("Complemento").Rows(0).Item("banderas") = banderas
                            DataSource.Tables("Complemento").Rows(0).Item("UUID") = UUID
                            DataSource.Tables("Complemento").Rows(0).Item("version") = version
                            DataSource.Tables("Complemento").Rows(0).Item("noCertificadoCFDI") = noCertificadoCFDI
                        End If
                    End If
                End If

                ' Only an XML-derived TablaAdicional5 can hold rows here. With exactly two rows
                ' the second is removed, and with any other count the table is left untouched.
                If DataSource.Tables.Contains("TablaAdicional5") AndAlso DataSource.Tables("TablaAdicional5").Rows.Count = 2 Then
                    Dim dr As DataRow = DataSource.Tables("TablaAdicional5").Rows(1)
                    DataSource.Tables("TablaAdicional5").Rows.Remove(dr)
                End If

                ' The tables were copied into DataSource, so disposing the parsed set does not
                ' affect what is returned. It is reached only on success.
                dsXMLinfo.Dispose()

                Return DataSource

            Catch ex As Exception
                ' The new exception keeps only ex.Message and sets no inner exception, so the
                ' original type and stack are not passed to the caller. The message is also
                ' written to the console.
                Dim strMessage As String = String.Format("Error al generar el DataSet del comprobante: {0}", ex.Message)
                Console.WriteLine(strMessage)
                Throw New Exception(strMessage)
            Finally
                If strCFDXMLBackup IsNot Nothing Then ComprobanteInfo.CFDXML = strCFDXMLBackup
            End Try
        End Function

        ''' <summary>
        ''' This returns a new "AduaneraDetalle" table with every column of dtBookDetail except
        ''' lc_txtinfo2. It also writes to dtBookDetail's own rows: each gets its 1-based position
        ''' in lc_txtdescq. A split row is left holding the values of its last token.
        ''' </summary>
        Public Function GetBookDetailInfoAduanera(ByVal dtBookDetail As DataTable) As DataTable

            Dim dtAduanera As DataTable

            Try


                dtAduanera = New DataTable("AduaneraDetalle")

                ' ImportRow copies values into matching columns of the target, so leaving
                ' lc_txtinfo2 out of the schema drops that value from every imported row.
                For Each col As DataColumn In dtBookDetail.Columns
                    If col.ColumnName = lc_txtinfo2 Then Continue For
                    dtAduanera.Columns.Add(col.ColumnName, col.DataType)
                Next

                Dim i As Integer = 0
                For Each filaLibro As DataRow In dtBookDetail.Rows

                    i = i + 1

                    filaLibro(lc_txtdescq) = i

                    ' A row with a blank code is imported unchanged, after numbering.
                    If Not String.IsNullOrEmpty(filaLibro(lc_txtcodigo).ToString.Trim) Then

                        ' The code, subTotal and ToTax fields are each split on lc_TokenSeparator.
                        ' Splitting text that has no separator gives one element, which takes the
                        ' single-row branch below.
                        Dim pedimentos As Array = Split(filaLibro(lc_txtcodigo).ToString.Trim, lc_TokenSeparator)
                        Dim series As Array = Split(filaLibro(lc_subTotal).ToString.Trim, lc_TokenSeparator)
                        Dim valoresAduaneros As Array = Split(filaLibro(lc_ToTax).ToString.Trim, lc_TokenSeparator)

                        ' If the three piece counts differ, the row is not imported at all and
                        ' silently leaves the customs table.
                        If pedimentos.Length = series.Length And pedimentos.Length = valoresAduaneros.Length And series.Length = valoresAduaneros.Length Then

                            If pedimentos.Length > 1 Then
                                Dim j As Integer = 0

                                ' With three pieces per field, three rows are imported: row j
                                ' carries the trimmed j-th code, subTotal and ToTax, and the other
                                ' columns are the same in each.
                                For j = 0 To pedimentos.Length - 1
                                    filaLibro(lc_txtcodigo) = pedimentos(j).ToString.Trim
                                    filaLibro(lc_subTotal) = series(j).ToString.Trim()
                                    filaLibro(lc_ToTax) = valoresAduaneros(j).ToString.Trim
                                    dtAduanera.ImportRow(filaLibro)
                                Next

                            Else
                                dtAduanera.ImportRow(filaLibro)
                            End If
                        End If
                    Else

                        dtAduanera.ImportRow(filaLibro)
                    End If

                Next

                Return dtAduanera
            Catch ex As Exception
                Dim strMessage As String = String.Format("Error al generar el detalle aduanero: {0}", ex.Message)
                Console.WriteLine(strMessage)
                Throw New Exception(strMessage)
            End Try
        End Function


        ''' <summary>
        ''' This replaces m_ComprobanteDAO with a new DAO. It builds an "Informe" set of the
        ''' Compania, BookDetail, Documento and Detalle tables and returns it with the comprobante
        ''' type resolved from the Naturaleza value.
        ''' </summary>
        Public Function GetReportDataSource(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_InformeInfo
            Try
                Dim dtBookDetail As DataTable
                Dim dtEnc As DataTable
                Dim dtDocumento As DataTable
                Dim dtDet As DataTable
                Dim CompaniaBAL As New Global.LORVAVEX.MINETRA.Satelites.Facturak.CLS_CompaniaBAL
                Dim SerieBAL As New CLS_SerieBAL
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
                Dim SerieInfo As CLS_SerieInfo
                Dim dsInforme As New DataSet("Informe")
                Dim BookId As Integer
                Dim Serie As String
                Dim TipoComprobante As Integer

                m_ComprobanteDAO = New CLS_ComprobanteDAO

                dtEnc = CompaniaBAL.GetCompaniaInfoAsTable
                dtEnc.TableName = "Compania"
                dtBookDetail = m_ComprobanteDAO.GetComprobanteAsTable(ComprobanteInfo)
                dtBookDetail.TableName = "BookDetail"

                ' These values are read from the first row. An empty comprobante table makes
                ' Rows(0) throw, and the Catch rethrows it.
                BookId = dtBookDetail.Rows(0)("IdDocto")
                Serie = dtBookDetail.Rows(0)("Serie")
                TipoComprobante = dtBookDetail.Rows(0)("Naturaleza")

                SerieInfo = SerieBAL.GetSeriesBySerie(Serie)
                TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(TipoComprobante)

                ' The book comes from the series' BookId, and the IdDocto value held in BookId
                ' picks the document. Here CLS_Book and CLS_Book_Document are created without the
                ' ConnectionString that the two-argument overload passes.
                Dim BookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book).GetBook(SerieInfo.BookId)

                Dim Book_Document As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(BookInfo)
                Book_Document.SetNumDocto(BookId)

                ' The header and detail tables are copied because a table owned by Book_Document
                ' cannot be added to another DataSet.
                dtDocumento = Book_Document.dtEnc.Copy
                dtDocumento.TableName = "Documento"
                dtDet = Book_Document.dtDet.Copy
                dtDet.TableName = "Detalle"

                dsInforme.Tables.AddRange(New DataTable() {dtEnc, dtBookDetail, dtDocumento, dtDet})

                Return New CLS_InformeInfo With {.TipoComprobante = TipoComprobanteInfo, .DataSource = dsInforme}
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' This returns the Facturak data set enriched with the book header, detail and customs
        ''' tables. It also writes the set to a file in the temp directory. When SerieInfo.BookId is
        ''' not positive, no branch returns or throws, so the function returns Nothing.
        ''' </summary>
        Public Function GetReportDataSource(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo) As DataSet
            Dim DataSource As DataSet
            Dim Book_Document As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document

            Try

                ' This writes the default folder into the shared configuration, so later callers
                ' see it as well. If gSystemConfig is Nothing, reading TempDirectory further down
                ' throws.
                If Not gSystemConfig Is Nothing Then
                    If gSystemConfig.TempDirectory = String.Empty Then
                        gSystemConfig.TempDirectory = gSystemConfig.ApplicationDirectory & lc_DefaultTempDirName
                    End If
                End If

                Dim dsXMLPartial As DataSet = Nothing

                If SerieInfo IsNot Nothing Then
                    If SerieInfo.BookId > 0 Then
                        Dim BookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}).GetBook(SerieInfo.BookId)

                        ' A blank header or detail table name both end in the same exception, and
                        ' a Nothing name makes Trim throw.
                        If BookInfo.HeaderTableName.Trim <> String.Empty Then
                            If BookInfo.DetailTableName.Trim <> String.Empty Then

                                Book_Document = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(BookInfo, ConnectionString)
                                ' The first SetNumDocto loads the document for the operation. The
                                ' second call derives its two extra arguments from the first
                                ' header row's Numero_de_Cheque.
                                Book_Document.SetNumDocto(ComprobanteInfo.OperationId)

                                Try
                                    ' Any failure here is swallowed, for example a header with no
                                    ' rows or no Numero_de_Cheque column. Book_Document then keeps
                                    ' the state from the first call.
                                    Book_Document.SetNumDocto(ComprobanteInfo.OperationId, String.Format(DefaultNomenclaturaFolioBanco, Book_Document.dtEnc.Rows(0).Item("Numero_de_Cheque")), String.Format(DefaultNomenclaturaFolioBanco, Book_Document.dtEnc.Rows(0).Item("Numero_de_Cheque")))
                                Catch ex As Exception
                                End Try

                                If Book_Document.dtEnc IsNot Nothing _
                                AndAlso Book_Document.dtDet IsNot Nothing Then
                                    ' The comprobante set is built first, so the book tables are
                                    ' added beside its tables and any tables parsed from the XML.
                                    DataSource = GetComprobanteDataSource(ComprobanteInfo)

                                    Dim DocumentoTable As DataTable = Book_Document.dtEnc.Copy
                                    DocumentoTable.TableName = lc_HeaderTableName
                                    DataSource.Tables.Add(DocumentoTable)

                                    Dim DetailTable As DataTable = Book_Document.dtDet.Copy
                                    DetailTable.TableName = lc_BookDetailTableName
                                    ' The detail copy is added before being passed to
                                    ' GetBookDetailInfoAduanera, so the numbering and split values
                                    ' written there land in this copy inside DataSource.
                                    ' Book_Document.dtDet is not changed.
                                    DataSource.Tables.Add(DetailTable)
                                    'Se generan los detalles del libro aduanero
                                    Dim AduanaraDetailTable As DataTable = GetBookDetailInfoAduanera(DetailTable)
                                    AduanaraDetailTable.TableName = lc_NameAduanera
                                    DataSource.Tables.Add(AduanaraDetailTable)

                                    ' Both passes take and return the whole data set and run only
                                    ' after the header, detail and customs tables are in place.
                                    DataSource = CalcularCampos_Old(DataSource)

                                    DataSource = SetIvaTasaReal(DataSource)

                                    Dim filename As String = gSystemConfig.TempDirectory

                                    If Not System.IO.Directory.Exists(filename) Then
                                        System.IO.Directory.CreateDirectory(filename)
                                    End If

                                    If System.IO.Directory.Exists(filename) Then
                                        ' SetNullToDefaultValues is called on the same object
                                        ' before WriteXml and before it is returned, so the file
                                        ' and the caller get the same data.
                                        SetNullToDefaultValues(DataSource)
                                        ' The path is
                                        ' String.Format(lc_TempReportDataSourceTemplate,
                                        ' filename). WriteXml to a path creates the file or
                                        ' overwrites an existing one on every call.
                                        DataSource.WriteXml(String.Format(lc_TempReportDataSourceTemplate, filename))
                                        Return DataSource
                                    Else
                                        Throw New Exception(String.Format("No existe el directorio temporal del módulo {0}.", gSystemConfig.ModuleName))
                                    End If
                                Else
                                    Throw New Exception("No se encontró la información del documento del libro.")
                                End If
                            Else
                                Throw New Exception("El libro no tiene definidas sus tablas de encabezado y detalle.")
                            End If
                        Else
                            Throw New Exception("El libro no tiene definidas sus tablas de encabezado y detalle.")
                        End If
                    End If
                Else
                    Throw New Exception("No se encontró la información de la serie.")
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' This loads the book's header rows filtered to NUM_DOC = OperationId and returns that
        ''' header table renamed to lc_HeaderTableName. It returns Nothing when no row matches or
        ''' when any exception occurs, since the bare Catch hides the cause.
        ''' </summary>
        Public Function GetOperationDataTable(ByVal BookId As Integer, ByVal OperationId As Integer) As DataTable

            Dim dsLibro As CLS_BookDataset

            Try

                dsLibro = New CLS_BookDataset(BookId, String.Format(lc_HeaderWHERECondition, OperationId))
                If dsLibro IsNot Nothing Then
                    If dsLibro.HeaderTable IsNot Nothing AndAlso dsLibro.HeaderTable.Rows.Count > 0 Then
                        dsLibro.HeaderTable.TableName = lc_HeaderTableName
                        Return dsLibro.HeaderTable
                    End If
                End If

                Return Nothing
            Catch
                Return Nothing
            End Try

        End Function

    End Class
End Namespace
