' Reads invoice and payment records that still need processing from one SQL database and
' cross-checks them against book tables reached through a second connection. Each instance keeps a
' main ConnectionString, used for the INVO, PAGO, PCFDCM and RECD queries, and a
' FacturakConnectionString that the book-table lookups fall back to when their optional ConnString
' argument is blank. Both constructors set the main connection first and then call
' LoadEncabezadoSchema and LoadDetalleSchema, so those calls run with a connection string already
' in place. The query and table-creation methods build SQL as text and report failure by writing a
' Spanish message to the console and throwing a new Exception carrying only that message.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Invoice30
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.Core

Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "Constantes"
    Public Const ProgramName As String = "InterfaseAlpha"
    Public Const SectionName As String = "ProcessFacturas"
#End Region

#Region "Atributos"
    ''' <summary>
    ''' Starts as an empty string, so if the parameterless constructor cannot resolve a connection,
    ''' queries run against an empty connection string rather than Nothing.
    ''' </summary>
    Protected _ConnectionString As String = String.Empty
    ''' <summary>
    ''' Neither constructor sets this, so it stays Nothing until assigned;
    ''' GetInvoiceProcessedFAC2PAG and GetCveProdPagoDET use it whenever their ConnString argument
    ''' is blank.
    ''' </summary>
    Private _FacturakConnectionString As String
    Protected m_EncabezadoSchema As DataTable
    Protected m_DetalleSchema As DataTable
#End Region

#Region "Constructores"
    ''' <summary>
    ''' Resolves the connection through CLS_DatabaseConnection, checks it with
    ''' SqlHelper.VerifyDatabaseConnection and only then loads the two schemas; if no connection
    ''' info comes back, nothing past the lookup runs.
    ''' </summary>
    Public Sub New()
        Try
            Dim DataLay As New CLS_DatabaseConnection()
            Dim DatabaseConection As CLS_DatabaseConnectionInfo = DataLay.GetEntityObject(":: LORVAVEX ::", "LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfacess.Outputs")
            If DatabaseConection IsNot Nothing Then
                ConnectionString = DataLay.GetConnectionString(DatabaseConection)
                SqlHelper.VerifyDatabaseConnection(ConnectionString)
                LoadEncabezadoSchema()
                LoadDetalleSchema()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the parameterless constructor, this one neither verifies the connection nor catches
    ''' errors, so a failure while loading the schemas reaches the caller.
    ''' </summary>
    Public Sub New(ConnString As String)
        ConnectionString = ConnString
        LoadEncabezadoSchema()
        LoadDetalleSchema()
    End Sub
#End Region

#Region "Propiedades"
    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
        End Set
    End Property

    Public Property FacturakConnectionString() As String
        Get
            Return _FacturakConnectionString
        End Get
        Set(ByVal value As String)
            _FacturakConnectionString = value
        End Set
    End Property

    Public Property EncabezadoSchema() As DataTable
        Get
            Return m_EncabezadoSchema
        End Get
        Set(value As DataTable)
            m_EncabezadoSchema = value
        End Set
    End Property

    Public Property DetalleSchema() As DataTable
        Get
            Return m_DetalleSchema
        End Get
        Set(value As DataTable)
            m_DetalleSchema = value
        End Set
    End Property
#End Region

#Region "Metodos"

#Region "Metodos Generales"

    ''' <summary>
    ''' Runs the embedded "ScriptsTablas" script in one ExecuteNonQuery call. An empty or missing
    ''' script skips execution and the function ends without a Return, which in VB yields False.
    ''' </summary>
    Public Shared Function CreateDatabaseTables(ConnString As String) As Boolean
        Try
            Dim Script As String = ""
            Script = CLS_ReflectionDAO.LoadEmbeddedScript("ScriptsTablas")
            If Not String.IsNullOrEmpty(Script) Then
                SqlHelper.ExecuteNonQuery(Script, ConnString)
                Return True
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("Error al crear las tablas: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as CreateDatabaseTables with the "ScriptsTablas33" script, except that an empty
    ''' script also shows an information message box before the function returns its default False.
    ''' </summary>
    Public Shared Function VerifyDatabaseTables33(ConnString As String) As Boolean
        Try
            Dim Script As String = ""
            Script = CLS_ReflectionDAO.LoadEmbeddedScript("ScriptsTablas33")
            If Not String.IsNullOrEmpty(Script) Then
                SqlHelper.ExecuteNonQuery(Script, ConnString)
                Return True
            Else
                MessageBox.Show("No se crearon tablas nuevas de V3.3", "Exito", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al crear las tablas: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

#End Region

#Region "Metodos Facturak"

    Public Function GetInvoicesToProcess() As DataTable
        Try
            Dim Query As New StringBuilder
            ' The format calls expand to " SELECT INVO.prs_empresa,INVO.emi_rfc ", so the result
            ' has exactly these two columns.
            Query.AppendLine(String.Format(" SELECT {1}.prs_empresa,{1}.{0} ", "emi_rfc", "INVO"))
            Query.AppendLine(String.Format(" FROM {0} AS {1} ", "INVO", "INVO"))
            ' The GROUP BY clause is split across two appends: this line ends with "GROUP BY
            ' INVO.prs_empresa" and the next adds ",INVO.emi_rfc;", giving one row per distinct
            ' company and RFC pair. Only INVO rows whose estatusFactura is 8 or 6, whose
            ' estatusDeclaracion is not 1 and that have a matching EMISO row on company and
            ' serieDoc are counted.
            Query.AppendLine(String.Format(" INNER JOIN EMISO AS EMISO ON EMISO.prs_empresa = {1}.prs_empresa AND EMISO.{0} = {1}.{0} WHERE {1}.estatusDeclaracion <> 1 AND({1}.estatusFactura = 8 OR {1}.estatusFactura = 6) GROUP BY {1}.prs_empresa", "serieDoc", "INVO"))
            Query.AppendLine(String.Format(" ,INVO.{0};", "emi_rfc"))
            Return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString)
        Catch ex As Exception
            Dim msg As String = $"Error al obtener las facturas por procesar FACTURAK: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

#End Region

#Region "Pagos"

    Public Function GetInvoicesToProcessPago() As DataTable
        Try
            Dim Query As New StringBuilder
            Query.AppendLine(String.Format(" SELECT {1}.prs_empresa,{1}.{0} ", "emi_RFC", "PAGO"))
            ' Table and alias are both PAGO, so later clauses can refer to PAGO directly.
            Query.AppendLine(String.Format(" FROM {0} AS {0} ", "PAGO"))
            Query.AppendLine(String.Format(" INNER JOIN {0} AS {0} ON {0}.prs_empresa = PAGO.prs_empresa AND {0}.serieDoc = PAGO.serieDoc ", "EMISO"))
            ' The inner join to RECE, aliased PAGR, keeps only payments with at least one RECE row
            ' whose folioFiscalPago equals the payment's folioFiscal; the GROUP BY then collapses
            ' the duplicates this join produces.
            Query.AppendLine(String.Format(" INNER JOIN {0} AS {1} ON PAGO.prs_empresa = {1}.prs_empresa AND PAGO.serieDoc = {1}.serieDoc AND PAGO.folioFiscal = {1}.folioFiscalPago ", "RECE", "PAGR"))
            ' Payments filter on the status column, where invoices use estatusFactura.
            Query.AppendLine(String.Format(" WHERE {0}.estatusDeclaracion <> 1 AND({0}.status = 8 OR {0}.status = 6) ", "PAGO"))
            Query.AppendLine(String.Format(" GROUP BY PAGO.prs_empresa,PAGO.{0};", "emi_RFC"))
            Return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString)
        Catch ex As Exception
            Dim msg As String = $"Error al obtener las facturas por procesar PAGOS: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns False when PCFDCM has no row for Id. Otherwise it walks the rows: series to book id,
    ''' book header table to the invoice row, that row's payment book to the payment table. The loop
    ''' stops at the first row whose payment query finds nothing, so a single unpaid row makes the
    ''' result False. Rows skipped because their series or table name is not found leave the
    ''' previous result unchanged.
    ''' </summary>
    Public Function GetInvoiceProcessedFAC2PAG(Id As String, Optional ConnString As String = "") As Boolean

        Try
            Dim bRet As Boolean = False
            Dim strQuery As New StringBuilder
            Dim dr As DataRow
            Dim TableHeaderName As String
            Dim penc As DataTable
            Dim macromBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)}

            ' Single quotes are doubled before the value goes inside quotes, so an Id of ab'c
            ' becomes 'ab''c' in the SQL text.
            strQuery.AppendLine(String.Format("SELECT * FROM PCFDCM WHERE PCFDCM_ID = '{0}'", Replace(Id, "'", "''")))

            penc = SqlHelper.ExecuteDatatable(strQuery.ToString(), ConnectionString)

            If penc IsNot Nothing Then

                If penc.Rows.Count > 0 Then

                    For Each dr In penc.Rows

                        Dim serie As String = IIf(Not IsDBNull(dr("serieDoc")), dr("serieDoc").ToString.Trim(), String.Empty)
                        Dim UUID As String = String.Empty
                        Dim folio As String = String.Empty

                        ' A non-blank folioDoc is taken as the UUID and matched later against
                        ' emrfc; only when it is null or blank is the plain folio used and matched
                        ' against FOLIO.
                        If Not IsDBNull(dr("folioDoc")) AndAlso Not String.IsNullOrWhiteSpace(dr("folioDoc")) Then
                            UUID = dr("folioDoc").ToString.Trim()
                        Else
                            folio = If(Not IsDBNull(dr("folio")), dr("folio").ToString.Trim(), String.Empty)
                        End If

                        Dim ObjSerieBAL As New BusinessLayer.CLS_SerieBAL
                        Dim seriesList = ObjSerieBAL.GetSeriesBySerie(serie)

                        If seriesList IsNot Nothing Then
                            TableHeaderName = macromBAL.GetHeaderTableName(seriesList.BookId)

                            If Not String.IsNullOrEmpty(TableHeaderName) Then
                                strQuery.Clear()
                                strQuery.AppendLine(String.Format("SELECT FOLIO, PCFDCM_ID, PCFDCM_CPAGO
                                                      FROM {0}
                                                      WHERE {2} = '{1}' ", TableHeaderName, IIf(Not String.IsNullOrWhiteSpace(UUID), Replace(UUID, "'", "''"), Replace(folio, "'", "''")), IIf(Not String.IsNullOrWhiteSpace(UUID), "emrfc", "FOLIO")))

                                Dim dtinvoice As DataTable = SqlHelper.ExecuteDatatable(strQuery.ToString(), IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))

                                If dtinvoice IsNot Nothing AndAlso dtinvoice.Rows.Count > 0 Then
                                    strQuery.Clear()
                                    ' Both values are converted from the first matching row only;
                                    ' a null or non-numeric value throws here and surfaces as the
                                    ' wrapped exception from the Catch block.
                                    Dim idBook As Integer = dtinvoice.Rows(0).Item("PCFDCM_CPAGO")
                                    Dim folioMacroM As Integer = dtinvoice.Rows(0).Item("FOLIO")
                                    TableHeaderName = macromBAL.GetHeaderTableName(idBook)
                                    If Not String.IsNullOrEmpty(TableHeaderName) Then
                                        ' folioMacroM is an Integer, so it is written without
                                        ' quotes and needs no escaping.
                                        strQuery.AppendLine($"SELECT PCFDCMPAG_EML
                                                               FROM {TableHeaderName}
                                                               WHERE PCFDCMPAG_FLREF = {folioMacroM}")

                                        Dim dtPago As DataTable = SqlHelper.ExecuteDatatable(strQuery.ToString(), IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))
                                        ' Any returned row counts as processed; the content of
                                        ' PCFDCMPAG_EML is not inspected.
                                        bRet = IIf(dtPago IsNot Nothing AndAlso dtPago.Rows.Count > 0, True, False)

                                        If Not bRet Then
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                End If

            End If
            Return bRet
        Catch ex As Exception
            Dim msg As String = $"Error al verificar si la factura ha sido procesada en PAGOS: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' No matching row gives an empty string; database errors reach the caller. An empty
    ''' NoControl returns an empty string with no query run.
    ''' </summary>
    Public Function GetFoliobyNoControl(BookId As String, NoControl As String, ConnString As String) As String
        Dim Folio As String = String.Empty
        Try
            If Not String.IsNullOrEmpty(NoControl) Then
                ' Matches BookId against PCFDCM_ID and NoControl against the emrfc column, with
                ' quotes doubled in both. The fallback connection here is Me.ConnectionString, not
                ' FacturakConnectionString.
                Dim strQuery As String = $"SELECT folio FROM PCFDCM WHERE PCFDCM_ID = '{Replace(BookId, "'", "''")}' AND emrfc = '{Replace(NoControl, "'", "''")}'"
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(strQuery.ToString(), IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, Me.ConnectionString))

                ' When no row matches, the result stays empty.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' The query selects lowercase folio; DataTable column lookup falls back to a
                    ' case-insensitive match, so "FOLIO" finds it.
                    Folio = dt.Rows(0)("FOLIO").ToString.Trim()
                End If
            End If
        Catch ex As Exception
            Dim msg As String = $"Error al obtener el folio por numero de control: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Folio
    End Function

#Region "V3.3"
    Public Function GetObservacionesFromPagoDetalle(IdEncabezado As Integer) As String
        Try
            ' IdEncabezado is an Integer, so its text is digits with an optional minus sign; 42
            ' becomes FolPago = '42'.
            Dim detalle As DataTable = SqlHelper.ExecuteDatatable($"select * from RECD where FolPago = '{IdEncabezado}'", ConnectionString)

            If detalle IsNot Nothing Then
                If detalle.Rows.Count > 0 Then
                    ' Only the first matching row is read; a database null in observacion becomes
                    ' an empty string through ToString.
                    Dim observaciones As String = detalle.Rows(0)("observacion").ToString
                    Return observaciones
                End If
            End If
            Return String.Empty

        Catch ex As Exception
            Dim msg As String = $"Error al obtener las Observaciones del DETALLE PAGOS: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
#End Region

    Public Function GetCveProdPagoDET(FolioFact As String, SerieFact As String, Optional ConnString As String = "") As DataTable
        Try
            Dim MacromBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)}
            ' The payment header table name is resolved before the series is checked, so that
            ' lookup runs even when the series turns out not to exist.
            Dim TableHeaderNamePago As String = MacromBAL.GetHeaderTableName("33") 'BOOK ID de Pago
            Dim seriesFact As BusinessLayer.CLS_SerieBAL = New BusinessLayer.CLS_SerieBAL() With {.ConnectionString = IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString)}
            Dim dataSeries As CLS_SerieInfo = seriesFact.GetSeriesBySerie(SerieFact)

            Dim dt As DataTable = Nothing

            ' An unknown series leaves dt as Nothing, which callers can tell apart from an empty
            ' table returned by a query that matched nothing.
            If dataSeries IsNot Nothing Then
                ' BookId is written unquoted and FolioFact quoted with quotes doubled; with BookId
                ' 5 and FolioFact 12 the clause reads WHERE PCFDCMPAG_ID = 5 AND PCFDCMPAG_FLREF =
                ' '12'.
                Dim strQuery As String = String.Format("SELECT PCFDCMPAG_SREF FROM {2} WHERE PCFDCMPAG_ID = {0} AND PCFDCMPAG_FLREF = '{1}'", dataSeries.BookId, Replace(FolioFact, "'", "''"), TableHeaderNamePago)
                dt = SqlHelper.ExecuteDatatable(strQuery.ToString(), IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, FacturakConnectionString))
            End If

            Return dt
        Catch ex As Exception
            Dim msg As String = $"Error al obtener la clave de producto del DETALLE PAGOS: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same filter and join as GetInvoicesToProcess, but groups by four more INVO columns
    ''' that it does not select. One company and RFC pair can therefore appear in several rows when
    ''' those columns differ between its invoices.
    ''' </summary>
    Public Function GetInvoicesToProcessMultiEmpresa() As DataTable
        Try
            Dim Query As New StringBuilder
            Query.AppendLine(String.Format(" SELECT {1}.prs_empresa,{1}.{0} ", "emi_rfc", "INVO"))
            Query.AppendLine(String.Format(" FROM {0} AS {1} ", "INVO", "INVO"))
            Query.AppendLine(String.Format(" INNER JOIN EMISO AS EMISO ON EMISO.prs_empresa = {1}.prs_empresa AND EMISO.{0} = {1}.{0} WHERE {1}.estatusDeclaracion <> 1 AND({1}.estatusFactura = 8 OR {1}.estatusFactura = 6) GROUP BY {1}.prs_empresa", "serieDoc", "INVO"))
            Query.AppendLine(String.Format(" ,INVO.{0}", "prs_razon"))
            Query.AppendLine(String.Format(" ,INVO.{0}", "nom_repet"))
            Query.AppendLine(String.Format(" ,INVO.{0}", "ind_repet"))
            Query.AppendLine(String.Format(" ,INVO.{0}", "nom_cortos"))
            Query.AppendLine(String.Format(" ,INVO.{0};", "emi_rfc"))
            Return SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString)
        Catch ex As Exception
            Dim msg As String = $"Error al obtener las facturas por procesar FACTURAK: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

#End Region


#End Region

End Class
End Namespace
