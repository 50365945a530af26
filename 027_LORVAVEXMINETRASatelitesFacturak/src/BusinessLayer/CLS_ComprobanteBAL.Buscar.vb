' Business-layer queries over comprobantes (fiscal documents) and their supporting data, plus the
' assembly of a saved report definition. Nearly every method hands its arguments straight to the
' shared m_ComprobanteDAO field and returns its result. Some methods first replace that field with
' a new CLS_ComprobanteDAO, so any call made afterwards works on the new instance. Failures are
' handled in several ways: rethrown as they are, rewrapped in a new Exception carrying a
' resource-formatted message, or shown in a MessageBox. GetReporteFacRec works out the report SQL
' and its filter questions, then saves them through CLS_ReportBAL.
Imports LORVAVEX.Facturak.EntityLayer
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraCore.EntityObjects
Imports ClosedXML.Excel
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.CoreFoundation.Facturak.EntityObjects

Namespace BusinessLayer

    Partial Public Class CLS_ComprobanteBAL

#Region "Declaraciones"
#End Region

#Region "Funciones"

        ''' <summary>
        ''' Passes the cutoff date to the DAO unchanged; m_ComprobanteDAO must already be set,
        ''' because this method does not create it.
        ''' </summary>
        Function GetComprobantesHastaLaFecha(ByVal FechaCorte As Date) As DataTable
            Return m_ComprobanteDAO.GetComprobantesHastaLaFecha(FechaCorte)
        End Function

        ''' <summary>
        ''' Filters defaults to an empty string and is forwarded as given, so any filter syntax is
        ''' whatever the DAO accepts.
        ''' </summary>
        Function GetDBTable(ByVal BookName As String, ByVal Fields As String, Optional ByVal Filters As String = "") As DataTable
            Return m_ComprobanteDAO.GetDBTable(BookName, Fields, Filters)
        End Function

        Public Overridable Function GetComprobantesEmitidosRecPreFac(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            Try
                ' Replaces the shared DAO field before querying, so later calls on this object use
                ' this new instance. The bare Throw keeps the original exception and its stack.
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Return m_ComprobanteDAO.GetComprobantesEmitidosRecPreFac(Anio, Mes)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Function ReconstruirPrefactura(ByVal BookID As Integer, ByVal ValorUnitario As Decimal, ByVal NoIdentificacion As String, ByVal NUMDOC As Integer)
            Try
                ' Recreates the shared DAO as the previous method does. The function has no
                ' declared return type, so the DAO result comes back as Object.
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Dim resultado = m_ComprobanteDAO.ReconstruirPrefactura(BookID, ValorUnitario, NoIdentificacion, NUMDOC)
                Return resultado
            Catch ex As Exception
                Throw
            End Try
        End Function
        Public Function GetCresfact06(ByVal NumControl As String, ByVal BookId As Integer, ByVal SeriesFolios As String) As String
            Try
                ' The catch keeps only the inner message inside a new generic Exception, so
                ' callers lose the original exception type.
                m_ComprobanteDAO = New CLS_ComprobanteDAO
                Dim resultado = m_ComprobanteDAO.GetCresfact06(NumControl, BookId, SeriesFolios)
                Return resultado
            Catch ex As Exception
                Throw New Exception(String.Format("Ocurrió un error al obtener los datos {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Employee, count and catalog lookups go through the existing DAO field, which is not
        ''' recreated here.
        ''' </summary>
        Public Function GetEmployeedAll() As DataTable
            Return m_ComprobanteDAO.GetEmployeedAll()
        End Function

        Public Function GetCountEmployees() As DataTable
            Return m_ComprobanteDAO.GetCountEmployees()
        End Function

        Public Function GetCatalogos() As DataTable
            Return m_ComprobanteDAO.GetCatalogos()
        End Function
        Function GetTopEmployeesAll(ByVal Registros As Integer) As DataTable
            Return m_ComprobanteDAO.GetTopEmployeesAll(Registros)
        End Function

        ''' <summary>
        ''' Forwards the worker key to the DAO and returns its integer result unchanged.
        ''' </summary>
        Function MarcaEmployeeZalbeno(ByVal CveTrabajador As String) As Integer
            Return m_ComprobanteDAO.MarcaEmployeeZalbeno(CveTrabajador)
        End Function
        Function GetIndexFromDataSet(ByVal DataSet As DataSet, ByVal TableName As String, ByVal FieldName As String) As Integer
            Try
                Dim rslt As Integer
                ' Scans the tables in order and stops at the first one whose name matches and
                ' which contains the column. If nothing matches, rslt keeps its default of 0,
                ' which looks the same as a match at index 0; any exception also gives 0.
                For i As Integer = 0 To DataSet.Tables.Count - 1
                    Dim dt As DataTable = DataSet.Tables(i)
                    If dt.TableName = TableName Then
                        If dt.Columns.Contains(FieldName) Then
                            rslt = i
                            Exit For
                        End If
                    End If
                Next
                Return rslt
            Catch
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Returns whatever integer the DAO produces for the order number, with no checks added
        ''' here.
        ''' </summary>
        Public Function ValidarOC(ByVal OrdenCompra As Integer) As Integer
            Return m_ComprobanteDAO.ValidarOC(OrdenCompra)
        End Function

        Function GetComprobantesTableEx1(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            ' Uses a local DAO instance, so unlike the methods that recreate the shared field,
            ' this one leaves m_ComprobanteDAO untouched.
            Dim ComprobanteDAO As New CLS_ComprobanteDAO
            Return ComprobanteDAO.GetComprobantesTableEx1(Book_Name, Anio, Mes)
        End Function

        ''' <summary>
        ''' Sends the UUID and the new reference to the DAO and returns its integer result as is.
        ''' </summary>
        Function UpdateReferencia(ByVal uuid As String, ByVal referencia As String) As Integer
            Return m_ComprobanteDAO.UpdateReferencia(uuid, referencia)
        End Function


        ''' <summary>
        ''' The three GetXml overloads look the XML up by entity, by UUID plus book, or by UUID
        ''' alone. Each one wraps a failure in the same resource message, with the inner message as
        ''' the format argument.
        ''' </summary>
        Function GetXml(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As String
            Try
                Return m_ComprobanteDAO.GetXml(ComprobanteInfo)
            Catch ex As Exception
                Throw New Exception(String.Format(ResourcesFacturak.BusinessLayer.CLS_ComprobanteBAL_ErrorObtenerXML, ex.Message))
            End Try
        End Function

        Function GetXml(ByVal UUID As String, BookId As Integer) As String
            Try
                Return m_ComprobanteDAO.GetXml(UUID, BookId)
            Catch ex As Exception
                Throw New Exception(String.Format(ResourcesFacturak.BusinessLayer.CLS_ComprobanteBAL_ErrorObtenerXML, ex.Message))
            End Try
        End Function
        Function GetXml(ByVal UUID As String) As String
            Try
                Return m_ComprobanteDAO.GetXml(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format(ResourcesFacturak.BusinessLayer.CLS_ComprobanteBAL_ErrorObtenerXML, ex.Message))
            End Try
        End Function


        ''' <summary>
        ''' The cancellation-acknowledgement overloads mirror GetXml, but they wrap errors with a
        ''' different resource message.
        ''' </summary>
        Function GetXmlAcuseCancelado(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As String
            Try
                Return m_ComprobanteDAO.GetXmlAcuseCancelado(ComprobanteInfo)
            Catch ex As Exception
                Throw New Exception(String.Format(ResourcesFacturak.BusinessLayer.CLS_CadenalBAL_ErrorObtenerXMLAcuse, ex.Message))
            End Try
        End Function

        Function GetXmlAcuseCancelado(ByVal UUID As String, BookId As Integer) As String
            Try
                Return m_ComprobanteDAO.GetXmlAcuseCancelado(UUID, BookId)
            Catch ex As Exception
                Throw New Exception(String.Format(ResourcesFacturak.BusinessLayer.CLS_CadenalBAL_ErrorObtenerXMLAcuse, ex.Message))
            End Try
        End Function
        Function GetXmlAcuseCancelado(ByVal UUID As String) As String
            Try
                Return m_ComprobanteDAO.GetXmlAcuseCancelado(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format(ResourcesFacturak.BusinessLayer.CLS_CadenalBAL_ErrorObtenerXMLAcuse, ex.Message))
            End Try
        End Function
        Public Function GetAyudaPagosCancelados(ByVal RFCCliente As String) As DataTable
            Try
                ' The empty catch ends the function without a Return statement.
                Return m_ComprobanteDAO.GetAyudaPagosCancelados(RFCCliente)
            Catch
            End Try
        End Function

        ''' <summary>
        ''' Two overloads: one filters by year and month, the other by a string date range plus a
        ''' user value. Both forward to the DAO unchanged.
        ''' </summary>
        Function GetComprobantesTable3(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            Return m_ComprobanteDAO.GetComprobantesTable3(Book_Name, Anio, Mes)
        End Function
        Function GetComprobantesTable3(ByVal Book_Name As String, ByVal fini As String, ByVal ffin As String, ByVal usr As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesTable3(Book_Name, fini, ffin, usr)
        End Function

        Public Function GetReporteFacRec(ByVal TipoBusqueda As Integer) As String

            Try
                ' Reads the general configuration first, because its digitizer flag decides below
                ' which base query the DAO provides.
                Dim configComprobante As CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
                Dim reportBAL As New CLS_ReportBAL
                '@D Variables:
                Dim reportName As String = ResourcesFacturak.BusinessLayer.CLS_ComprobanteBAL_NombreReporteFacRec
                Dim reportInfo As CLS_ReportInfo = reportBAL.GetReport(reportName)

                ' The two filter clauses are inserted into the base query as text; their own
                ' {0}/{1} placeholders stay in the SQL for the report engine to fill later. Index
                ' 0 filters by currency value, index 1 by book id and value.
                Dim FiltrosReporte() As String = New String() {"WHERE t.book_name=money_symbol AND t.value='{0}'", "WHERE t.book_id={0} AND t.value='{1}'"}
                Dim Str_Existe As String = String.Empty
                Dim Str_SqlStatement As String = String.Empty
                Dim Str_QueryPorValidar As String = String.Empty

                If reportInfo IsNot Nothing Then
                    ' Makes the stored SQL uppercase, then removes both filter clauses (also
                    ' uppercase) to get back the base query. If no report is stored, Str_Existe
                    ' stays empty.
                    Str_Existe = reportInfo.SQLStatement.ToString.ToUpper.Replace(FiltrosReporte(0).ToString.ToUpper, String.Empty).Replace(FiltrosReporte(1).ToString.ToUpper, String.Empty)
                End If

                ' Takes the DAO query chosen by the configuration flag and makes it uppercase, so
                ' it compares fairly with the stripped stored query.
                If configComprobante.IsDigitalizadorValidaNET = True Then
                    Str_SqlStatement = m_ComprobanteDAO.QueryDitalizador().ToUpper
                Else
                    Str_SqlStatement = m_ComprobanteDAO.QueryNormal().ToUpper
                End If

                ' The stored base query is reused only when it matches the DAO query after
                ' trimming; otherwise the DAO query is used. Either way, the text now has a {0}
                ' slot for a filter clause.
                If Str_Existe.Trim = Str_SqlStatement.Trim Then
                    Str_QueryPorValidar = Str_Existe
                Else
                    Str_QueryPorValidar = Str_SqlStatement
                End If
                ' Example: with TipoBusqueda 0 the result holds "WHERE T.BOOK_NAME=MONEY_SYMBOL
                ' AND T.VALUE='{0}'" at the {0} slot. With a value other than 0 or 1,
                ' Str_SqlStatement stays the unformatted uppercase DAO query.
                If TipoBusqueda = 0 Then
                    Str_SqlStatement = (String.Format(Str_QueryPorValidar, FiltrosReporte(0).ToString.ToUpper))
                ElseIf TipoBusqueda = 1 Then
                    Str_SqlStatement = (String.Format(Str_QueryPorValidar, FiltrosReporte(1).ToString.ToUpper))
                End If

                Dim ReportId As Integer

                'Actualizamos Propiedades:
                If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then
                    reportInfo = New CLS_ReportInfo
                End If
                With reportInfo
                    .Name = reportName
                    .Description = reportName
                    .ReportType = CLS_ReportInfo.eReportType.MainReport
                    .SQLStatement = Str_SqlStatement

                    ' Builds the report's questions. RQ01 and RQ02 are always added and their
                    ' content depends on TipoBusqueda; RQ04 is added only when TipoBusqueda is 1.
                    Dim ReportarPor = New List(Of CLS_ReportQuestionInfo)
                    Dim RQ01 As New CLS_ReportQuestionInfo
                    Dim RQ02 As New CLS_ReportQuestionInfo
                    Dim RQ04 As New CLS_ReportQuestionInfo

                    With RQ01

                        If TipoBusqueda = 0 Then

                            .FilterName = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Moneda
                            .FilterPrompt = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_InsertarMoneda
                            .FieldType = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_TextBox
                            .CompareOperator = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Igual
                            ' For the currency search, the first question gets a help lookup from
                            ' the country book, obtained or created through GetOrCreateHelp.
                            .HelpId = DefaultBooks.Country.GetOrCreateHelp()
                            .Obligatorio = True
                        ElseIf TipoBusqueda = 1 Then
                            .FilterName = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Clave
                            .FilterPrompt = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_InsertarClave
                            .FieldType = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_TextBox
                            .CompareOperator = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Igual
                            .Obligatorio = True


                        End If
                    End With
                    ReportarPor.Add(RQ01)
                    With RQ02
                        If TipoBusqueda = 0 Then
                            .FilterName = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Ciudad
                            .FilterPrompt = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_InsertarCiudad
                            .FieldType = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_TextBox
                            .CompareOperator = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Igual
                            ' For the currency search, the second question gets its help lookup
                            ' from the state book. The key search (type 1) gives neither question
                            ' a HelpId.
                            .HelpId = DefaultBooks.State.GetOrCreateHelp()
                            .Obligatorio = True
                        ElseIf TipoBusqueda = 1 Then
                            .FilterName = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Descripcion
                            .FilterPrompt = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_InsertarDescripcion
                            .FieldType = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_TipoCampoDescripcion
                            .CompareOperator = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Igual
                            .Obligatorio = True


                        End If
                    End With
                    ReportarPor.Add(RQ02)
                    ' The extra currency-symbol question exists only for the key search, so that
                    ' search asks three questions and the currency search asks two.
                    If TipoBusqueda = 1 Then
                        RQ04.FilterName = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_SimboloMoneda
                        RQ04.FilterPrompt = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_InsertarSimboloDescripcion
                        RQ04.FieldType = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_TipoCampoDescripcion
                        RQ04.CompareOperator = ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Igual
                        RQ04.Obligatorio = True
                        ReportarPor.Add(RQ04)
                    End If

                    '@D Grabamos:
                    If .ActualizarPorChk Then
                        ReportId = reportBAL.Save(reportInfo, ReportarPor)
                    End If

                    ' A positive existing Id takes priority over the id returned by Save. A
                    ' brand-new report returns the saved id, or "0" if it was not saved.
                    If .Id > 0 Then
                        ReportId = .Id
                    Else
                        ReportId = ReportId
                    End If

                End With
                Return ReportId.ToString

            Catch ex As Exception

                ' Errors are shown in a dialog rather than thrown, so the function reaches its end
                ' without a Return and callers receive Nothing.
                MessageBox.Show(String.Format(ResourcesFacturak.BusinessLayer.CLS_CadenalBAL_ErrorAlGuardarReporte, ex.Message))

            End Try

        End Function
        Public Function GetListaUUIDsFact(ByVal dt As DataTable) As String
            Try
                Dim ListaFiltrada As New List(Of DataRow)
                Dim ListaMsg As String = String.Empty
                ' Rows whose ID_EFOS column equals the configured EFOS value are collected in
                ' ListaFiltrada. Every other row adds its Serie to the message, using the
                ' first-item format for the first row and the follow-on format for the rest.
                For Each row As DataRow In dt.Rows
                    If row(ResourcesBraberen.BusinessLayer.CLS_ComprobanteBAL_ID_EFOS).ToString = ResourcesBraberen.BusinessLayer.CLS_ComprobanteBAL_RFCEFOS Then
                        ListaFiltrada.Add(row)
                    Else
                        If ListaMsg = String.Empty Then
                            ListaMsg = String.Format(ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_MensajeFolio, row(ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Serie).ToString)
                        Else
                            ListaMsg &= String.Format(ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_MensajeFolioSiguiente, row(ResourcesWebExpert.BusinessLayer.CLS_ComprobanteBAL_Serie).ToString)
                        End If
                    End If
                Next
                ' The accumulated list is wrapped in the validation message. An empty table, or
                ' one where every row matches, still returns that message with an empty list.
                ListaMsg = String.Format(ResourcesBraberen.BusinessLayer.CLS_ComprobanteBAL_MensajeValidaEFOS, ListaMsg)
                Return ListaMsg
            Catch ex As Exception
                ' As in GetReporteFacRec, a failure shows a dialog and the function returns
                ' Nothing.
                MessageBox.Show(String.Format(ResourcesFacturak.BusinessLayer.CLS_ComprobanteBAL_MensajeError, ex.Message))

            End Try
        End Function
        ''' <summary>
        ''' Both tables and both search-parameter arrays go to the DAO unchanged; MetodoBusqueda
        ''' decides in the DAO which array is used.
        ''' </summary>
        Public Function GetPagoFacturasPUE(ByVal MetodoBusqueda As Integer, ByVal dt As DataTable, ByVal dt2 As DataTable, ByVal Buq_AnioxMes() As String, ByVal Buq_User_Fechas() As String) As DataTable
            Return m_ComprobanteDAO.GetPagoFacturasPUE(MetodoBusqueda, dt, dt2, Buq_AnioxMes, Buq_User_Fechas)

        End Function

        ''' <summary>
        ''' Returns the DAO's result for the document and payment tables without any further
        ''' processing.
        ''' </summary>
        Public Function RemoverSeriePago(ByVal dt As DataTable, ByVal dtPagos As DataTable) As DataTable
            Return m_ComprobanteDAO.RemoverSeriePago(dt, dtPagos)
        End Function
        ''' <summary>
        ''' Looks up a single comprobante by UUID and book, or below by document number and
        ''' registration date, both through the shared DAO.
        ''' </summary>
        Public Function GetComprobante2(ByVal UUID As String, ByVal BookId As Integer) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante2(UUID, BookId)
        End Function
        Function GetComprobanteByNum_DocFecha(ByVal Num_Doc As String, ByVal FechaAlta As Date) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByNum_DocFecha(Num_Doc, FechaAlta)
        End Function
#End Region

        ''' <summary>
        ''' Delegates to the DAO's FolioRepetidoBMensual. Any failure is rethrown with the
        ''' monthly-folio resource message, so the False default is returned only if the DAO itself
        ''' returns False.
        ''' </summary>
        Public Function FolioRepetidoMensual(ByVal FolioNumber As String, ByVal Fecha As Date) As Boolean
            Dim rslt As Boolean = False
            Try
                rslt = m_ComprobanteDAO.FolioRepetidoBMensual(FolioNumber, Fecha)
            Catch ex As Exception
                Throw New Exception(String.Format(ResourcesFacturak.BusinessLayer.CLS_ComprobanteBAL_ErrorAlValidarFolioMensual, ex.Message))
            End Try
            Return rslt
        End Function

        ''' <summary>
        ''' Same pattern for UUID uniqueness within the month of Fecha: the DAO's Boolean is
        ''' returned, and errors are rewrapped with the monthly-UUID message.
        ''' </summary>
        Public Function UniqueUUIDBMes(ByVal UUID As String, ByVal Fecha As Date) As Boolean
            Dim rlst As Boolean = False
            Try
                rlst = m_ComprobanteDAO.UniqueUUIDBMes(UUID, Fecha)
            Catch ex As Exception
                Throw New Exception(String.Format(ResourcesFacturak.BusinessLayer.CLS_ComprobanteBAL_ErrorAlValidarUUIDMensual, ex.Message))
            End Try
            Return rlst
        End Function


    End Class
End Namespace
