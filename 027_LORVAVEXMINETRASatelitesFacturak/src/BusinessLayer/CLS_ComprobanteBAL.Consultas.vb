' Business-layer query and mail entry points for comprobantes, nearly all of which pass their
' arguments straight to a CLS_ComprobanteDAO held in the shared m_ComprobanteDAO field and return
' its DataTable or CLS_ComprobanteInfo. Some methods assign a fresh DAO to that field before
' querying, which also leaves it set for later calls. The rest use whatever instance the field
' already holds, so one of the former, or other code in the class, must run first. The one method
' with its own logic builds a monthly report by resetting a flag column and appending
' cancellations from the same month. The SendByMail overloads fill missing arguments with Nothing
' and funnel into one four-argument call.
Imports LorvavexOCR.v1
Imports Microsoft.VisualBasic
Imports System.Net.Mail
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Enumerations.SystemEntitys
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Drawing.Printing
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Enumerations
Imports LorvavexPdfReader.v1
Imports LORVAVEX.SPLIBPortable.v1.MSReports
Imports LorvavexPdfReader
Imports LORVAVEX.MINETRA.Satelites.Facturak.Enumerations
Imports LorvavexPdfReader.v1.PDFItems

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL
        Private m_Flag As Boolean

        ''' <summary>
        ''' Creates a new DAO, stores it in m_ComprobanteDAO, and passes year, month, operation
        ''' field, simple fields and database name through unchanged; the bare Throw rethrows the
        ''' DAO's exception with its original stack trace.
        ''' </summary>
        Public Overridable Function GetComprobantesEmitidosWithOperationTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String, CamposSimples As String, BaseDatos As String) As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Return m_ComprobanteDAO.GetComprobantesEmitidosWithOperationTable33(Anio, Mes, FieldOperation, CamposSimples, BaseDatos)
            Catch ex As Exception
                Throw
            End Try
        End Function
        Public Overridable Function GetComprobantesEmitidosTableSS(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Return m_ComprobanteDAO.GetComprobantesEmitidosTableSS(Anio, Mes)
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Only the operation field is forwarded; no year or month restriction is applied at this
        ''' layer.
        ''' </summary>
        Public Overridable Function GetComprobantesEmitidosWithOperationTablePE(ByVal FieldOperation As String) As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Return m_ComprobanteDAO.GetComprobantesEmitidosWithOperationTablePE(FieldOperation)
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Uses the DAO already in m_ComprobanteDAO without creating one; if no earlier call has
        ''' assigned the field, this throws NullReferenceException.
        ''' </summary>
        Public Function GetComprobantesEmitidosTable(ByVal ClientRFC As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable(ClientRFC)
        End Function

        ''' <summary>
        ''' Filtro is optional, so callers may omit it; the two-argument overload below forwards to
        ''' a separate DAO overload rather than to this one.
        ''' </summary>
        Public Function GetComprobantesEmitidos33Table(ByVal ClientRFC As String, ByVal EbookDB As String, ByVal TipoOperacion As TipoOperacion, Optional ByVal Filtro As String = "") As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidos33Table(ClientRFC, EbookDB, TipoOperacion, Filtro)
        End Function
        Public Function GetComprobantesEmitidos33Table(ByVal ClientRFC As String, ByVal EbookDB As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidos33Table(ClientRFC, EbookDB)
        End Function

        ''' <summary>
        ''' Overloads resolve by argument count: the client key alone selects this unrestricted
        ''' query, while adding Anio and Mes selects the month-scoped one below.
        ''' </summary>
        Public Function GetComprobantesEmitidosTable_ByClaveCliente(ByVal ClaveCliente As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable_ByClaveCliente(ClaveCliente)
        End Function

        Public Function GetComprobantesEmitidosTable_ByClaveCliente(ByVal ClaveCliente As String,
                                                                    ByVal Anio As Integer,
                                                                    ByVal Mes As Integer) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable_ByClaveCliente(ClaveCliente, Anio, Mes)
        End Function

        Public Function GetComprobantesEmitidosTable_ByRFCCliente(ByVal RFCCliente As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable_ByRFCCliente(RFCCliente)
        End Function

        Public Function GetComprobantesEmitidosByFecha(ByVal Fecha As Date) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosByFecha(Fecha)
        End Function

        ''' <summary>
        ''' Throw ex rethrows the same exception object, so its stack trace restarts at this method
        ''' instead of inside the DAO.
        ''' </summary>
        Public Function GetComprobantesCanceladosTable() As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Return m_ComprobanteDAO.GetComprobantesCanceladosTable()
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Function GetComprobantesCanceladosTableSS() As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Return m_ComprobanteDAO.GetComprobantesCanceladosTableSS()
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Function GetCFDIsCanceladosPdtesSATTable() As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Return m_ComprobanteDAO.GetCFDIsCanceladosPdtesSATTable()
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Function GetComprobantesTables() As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Return m_ComprobanteDAO.GetComprobantesTables()
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Uses the existing DAO instance; the local is assigned only inside Try, and any failure
        ''' rethrows before the Return is reached.
        ''' </summary>
        Public Function GetAllComprobantesTable() As DataTable
            Dim dtComprobantes As DataTable
            Try
                dtComprobantes = m_ComprobanteDAO.GetAllComprobantesTable()
            Catch ex As Exception
                Throw ex
            End Try
            Return dtComprobantes
        End Function

        ''' <summary>
        ''' The start date is forwarded to the DAO's GetComprobantesbyFecha query; this layer does
        ''' no date arithmetic.
        ''' </summary>
        Public Function GetComprobantesbyInitialDate(ByVal initialDate As Date) As DataTable

            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Return m_ComprobanteDAO.GetComprobantesbyFecha(initialDate)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the month's report: the DAO supplies the comprobantes for Anio and Mes, every one
        ''' of those rows gets its flag column set to False, and then each cancellation dated in the
        ''' same year and month is appended.
        ''' </summary>
        Public Function GetComprobantesToReportTable(Anio As Integer, Mes As Integer) As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Dim NewDt As DataTable = m_ComprobanteDAO.GetComprobantesToReportTable(Anio, Mes)
                ' The column name is CLS_Const.Lorvavex followed by one extra character, and NewDt
                ' must contain it or the assignment throws; the reset runs before any import, so
                ' imported cancellation rows keep their own value instead of being forced to
                ' False.
                For Each rowComprobante As DataRow In NewDt.Rows
                    rowComprobante(CLS_Const.Lorvavex & Chr(255)) = False
                Next
                ' The full cancellations table is fetched with no date filter, so the month
                ' selection happens row by row below.
                Dim CancelationsDT As DataTable = m_ComprobanteDAO.GetComprobantesCanceladosTable()
                For Each rowCancelacion As DataRow In CancelationsDT.Rows
                    ' AndAlso skips the Year and Month checks when the date column is DBNull, so
                    ' null dates are never converted; both parts must match, so with Mes = 3 a
                    ' cancellation in month 3 of year Anio is kept, while one in month 3 of the
                    ' previous year is skipped.
                    If IsDBNull(rowCancelacion(CLS_Const.Lorvavex & Chr(193))) = False AndAlso (Anio = Year(rowCancelacion(CLS_Const.Lorvavex & Chr(193))) And Mes = Month(rowCancelacion(CLS_Const.Lorvavex & Chr(193)))) Then
                        ' ImportRow copies the row's values into NewDt, matching them to its
                        ' columns by name and keeping the row's original state.
                        NewDt.ImportRow(rowCancelacion)
                    End If
                Next
                Return NewDt
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(ComprobanteInfo)
        End Function

        ''' <summary>
        ''' GetComprobante overloads differ by parameter types: GetComprobante("A", 5) binds here as
        ''' series and operation id, while GetComprobante("A", "B") binds to the UUID and book-name
        ''' overload further down.
        ''' </summary>
        Public Function GetComprobante(ByVal SerieName As String,
                                       ByVal OperationId As Integer) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(SerieName, OperationId)
        End Function

        Public Function GetComprobanteByBookIdNum_Doc(ByVal Num_Doc As String,
                                      ByVal BookId As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByBookIdNum_Doc(Num_Doc, BookId)
        End Function


        ''' <summary>
        ''' MesesConsulta is passed through untouched; any limit by number of months is applied in
        ''' the DAO.
        ''' </summary>
        Public Function GetComprobante(ByVal SerieName As String,
                                       ByVal OperationId As Integer,
                                       ByVal MesesConsulta As Integer) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(SerieName, OperationId, MesesConsulta)
        End Function

        Public Function GetComprobanteBySerieFolio(ByVal SerieName As String,
                                                   ByVal FolioNumber As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteBySerieFolio(SerieName, FolioNumber)
        End Function

        Public Function GetComprobanteByUUID(ByVal UUID As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByUUID(UUID)
        End Function
        Public Function GetComprobanteByNoControl(ByVal SerieName As String, ByVal NoControl As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByNoControl(SerieName, NoControl)
        End Function

        Public Function GetComprobanteBySerieFolioFecha(ByVal SerieName As String,
                                                        ByVal FolioNumber As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteBySerieFolioFecha(SerieName, FolioNumber, Fecha)
        End Function

        Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByUuidFecha(UUID, Fecha)
        End Function

        ''' <summary>
        ''' A single string argument selects this UUID overload; it and GetComprobanteByUUID call
        ''' different DAO methods.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(UUID)
        End Function


        Public Function GetComprobanteByOpId(ByVal OpId As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobantebyOPID(OpId)
        End Function

        ''' <summary>
        ''' filtro goes to the DAO as-is; this layer neither builds nor checks it.
        ''' </summary>
        Public Function GetNotaVenta(filtro As String) As DataTable
            Return m_ComprobanteDAO.GetNotaVenta(filtro)
        End Function


        Public Function GetComprobante(ByVal UUID As String, ByVal BookName As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(UUID, BookName)
        End Function

        ''' <summary>
        ''' Each SendByMail overload fills its absent arguments with Nothing and calls the next
        ''' wider overload, ending in the four-argument call; because all are Overridable and called
        ''' virtually, overriding a wider overload in a subclass also changes what these shorter
        ''' ones do.
        ''' </summary>
        Public Overridable Function SendByMail(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Return SendByMail(ComprobanteInfo, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' Only the print template is supplied, so GeneralCfg reaches the wider overloads as
        ''' Nothing.
        ''' </summary>
        Public Overridable Function SendByMail(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal PrintTemplateInfo As CLS_PrintTemplateInfo) As Integer
            Return SendByMail(ComprobanteInfo, Nothing, PrintTemplateInfo)
        End Function


        ''' <summary>
        ''' Only the configuration is supplied; the print template is passed on as Nothing.
        ''' </summary>
        Public Overridable Function SendByMail(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal GeneralCfg As CLS_EstuderConfigurationInfo) As Integer
            Return SendByMail(ComprobanteInfo, GeneralCfg, Nothing)
        End Function

        Public Overridable Function SendByMail(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal GeneralCfg As CLS_EstuderConfigurationInfo, ByVal PrintTemplateInfo As CLS_PrintTemplateInfo) As Integer
            ' Adds Nothing as the fourth argument; every shorter overload reaches this point, and
            ' its Integer result is returned unchanged back up the chain.
            Return SendByMail(ComprobanteInfo, GeneralCfg, PrintTemplateInfo, Nothing)
        End Function


    End Class
End Namespace
