' Module-level entry points for payment and CFDI actions. Each takes plain or comma-joined
' strings, turns them into typed values and hands the work to a business-layer object, mostly a
' new CLS_InvoicesPagos. The payment actions share one date step: if Fechas contains the text
' StringTable.a(-371865414) returns, it is split on commas and only the first piece is parsed.
' When the current custom date format differs from StringTable.a(-371853448), the parsed date is
' printed in that format and parsed again. GeneratePaymentReceipts checks a whole batch before one
' GenerarPago call, while ApplyProjectConfig and StampPayments look a project up locally before
' asking the license proxy.
Imports System.Collections.Specialized
Imports System.IO
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

Partial Module FormLauncher

#Region "Facturak"
    ''' <summary>
    ''' Metodo que crea una instancia de la ventana Bitácora de cambios de CFDI
    ''' </summary>
    Public Sub ShowCfdiLog()

        Dim _frmBitacoraCFDI As frmBitacoraCFDI
        Dim _exception As Exception

        ' The dialog is modal, so the call returns only after the user closes the window.
        Try

            _frmBitacoraCFDI = New frmBitacoraCFDI

            _frmBitacoraCFDI.ShowDialog()

        Catch _exception

            ' Only the message text of the caught exception is carried over; it is not attached as
            ' the inner exception.
            Throw New Exception($"Error: Run_BitacoraDeCambiosCFDI() {_exception.Message}")

        End Try

    End Sub

    ''' <summary>
    ''' Metodo que crea un REP masivo 
    ''' </summary>
    Public Sub GeneratePaymentReceipts(Seriees As String, Foolios As String)

        Dim _operationBalance As CLS_ComprobanteBAL
        Dim _operationalBook As CLS_OperacionBAL
        Dim _operation As CLS_OperacionInfo = Nothing
        Dim _invoice As CLS_ComprobanteInfo
        Dim _serie As CLS_SerieInfo
        Dim _listOperations As List(Of CLS_OperacionInfo)
        Dim _seriees As String()
        Dim _foolios As String()
        Dim _serieBalance As CLS_SerieBAL
        Dim _client As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo
        Dim _book As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
        Dim _recepcionPagos As CLS_RecepcionPagos

        Try

            _operationBalance = New CLS_ComprobanteBAL
            _invoice = New CLS_ComprobanteInfo
            _operationalBook = New CLS_OperacionBAL
            _operation = New CLS_OperacionInfo
            _serieBalance = New CLS_SerieBAL
            _serie = New CLS_SerieInfo
            Dim _operationInfo As CLS_OperacionInfo = Nothing
            _book = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
            _recepcionPagos = New CLS_RecepcionPagos

            _listOperations = New List(Of CLS_OperacionInfo)

            ' Series and folios are paired by position, so the two lists must be given in the same
            ' order.
            _seriees = Seriees.Split(","c)

            _foolios = Foolios.Split(","c)

            ' The loop bound comes from the series count alone. Extra folios are ignored, and
            ' fewer folios than series raise an index error, which the Catch below wraps. An empty
            ' Seriees still yields one empty element, so the loop runs once.
            Dim _lenghtSeriees = _seriees.Count - 1

            For i = 0 To _lenghtSeriees

                ' Any pair that cannot be resolved throws at once and aborts the whole batch, so
                ' GenerarPago runs only when every pair produced an operation.
                _invoice = _operationBalance.GetComprobanteBySerieFolio(_foolios(i), _seriees(i))

                If Not _invoice Is Nothing Then

                    _serie = _serieBalance.GetSeriesBySerie(_foolios(i))

                    _operation = _operationalBook.GetOperacionByComprobante(_serie, _invoice.OperationBookId,
                                                                           _invoice.OperationId)

                    If Not _operation Is Nothing Then

                        _client = _book.GetClient(_operation.Receptor.Rfc)


                        ' The receiving RFC of the operation must match a client in the book, and
                        ' that client must have a non-empty CveCtaContable. Otherwise the batch
                        ' stops with a message naming the RFC.
                        If _client Is Nothing OrElse String.IsNullOrEmpty(_client.CveCtaContable) Then

                            Throw New Exception($"Error: No se encontró al cliente en el libro de ""Clientes"" verifique que el RFC: {_operation.Receptor.Rfc} pertazca al cliente.")

                        End If

                        ' Operations accumulate in input order and go together to the single
                        ' GenerarPago call below.
                        _listOperations.Add(_operation)

                    Else

                        Throw New Exception($"Error: No se pudo obtener la operación.")

                    End If

                Else
                    Throw New Exception($"Error: No se pudo obtener el documento.")

                End If

            Next

            ' _operationInfo is still Nothing here. If GenerarPago returns False, no message is
            ' shown and no exception is raised.
            If _recepcionPagos.GenerarPago(_listOperations, _operationInfo, True, 0, False, String.Empty) Then

                MessageBox.Show($"Proceso realizado con éxito.", "Información", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)

            End If

        Catch _ex As Exception

            ' Every failure is re-thrown with this prefix, including the specific messages thrown
            ' inside the loop.
            Throw New Exception($"Error: Chk_REP_MassiveInvoice() {_ex.Message}")

        End Try

    End Sub

    ''' <summary>
    ''' Shows the table that FindConfigEntry builds. Its Found flag is read into a local and not
    ''' used, so the table is shown whether or not Uuids matched, and may be empty.
    ''' </summary>
    Public Sub ShowXmlDataTable(Uuids As String)

        Dim _selectRecord As DataTable

        Try

            Using _frm As New DataTableViewerForm()

                Dim _executeStoredProcedure As Boolean = False

                ' The cast holds because FindConfigEntry returns a DataTable on every path, empty
                ' on failure.
                _selectRecord = CType(FindConfigEntry(Uuids, _executeStoredProcedure), DataTable)

                _frm.LoadData(_selectRecord)

                _frm.ShowDialog()

            End Using

        Catch _ex As Exception

            Throw New Exception($"Error: ShowXmlDataTable() {_ex.Message}")

        End Try

    End Sub

    ''' <summary>
    ''' Writes the text from BookConfigProvider.tt() to a file, reads it back with DataSet.ReadXml
    ''' and returns the first table. That text must therefore be XML a DataSet can load. Found
    ''' reports whether any row matched Value.
    ''' </summary>
    Public Function FindConfigEntry(Value As String, ByRef Found As Boolean) As Object

        Dim _table As New DataTable
        Dim _path As String
        Dim _dataSet As DataSet

        Found = False
        _path = String.Empty

        Try

            ' The file path is built by putting Application.StartupPath into the format string
            ' from StringTable.a(-371853391).
            _path = String.Format(StringTable.a(-371853391), Application.StartupPath)

            ' Both branches write the same content; the existing file is deleted first, and a new
            ' StreamWriter creates the file when it is absent.
            If File.Exists(_path) Then

                File.Delete(_path)
                Dim _writer As New StreamWriter(_path)
                _writer.Write(BookConfigProvider.tt())
                _writer.Close()

            Else

                Dim _writer As New StreamWriter(_path)
                _writer.Write(BookConfigProvider.tt())
                _writer.Close()

            End If

            _dataSet = New DataSet
            _dataSet.ReadXml(_path)

            ' If the XML yields no tables, the exception thrown below is swallowed by the empty
            ' Catch, and the initial empty table is returned.
            If _dataSet IsNot Nothing AndAlso _dataSet.Tables.Count > 0 Then

                _table = _dataSet.Tables(0)

                For Each _row As DataRow In _table.Rows

                    ' The match is exact and case-sensitive. The cell is trimmed but Value is not.
                    ' A row counts only when its second column, named by
                    ' StringTable.a(-371853376), is also non-empty. Example: Value "A1" matches a
                    ' cell " A1 " with a filled second column, but " A1" passed as Value does not.
                    If Value.Equals(_row(StringTable.a(-371853360)).ToString().Trim()) AndAlso
                       Not String.IsNullOrEmpty(_row(StringTable.a(-371853376)).ToString().Trim()) Then

                        Found = True
                        Exit For

                    End If

                Next

                ' Both this early return and the final one return the same table object, so the
                ' row count does not change the result.
                If _table.Rows.Count > 0 Then

                    Return _table

                End If

            Else

                Throw New Exception(StringTable.a(-371853322))

            End If

        Catch _ex As Exception

        End Try

        ' After any swallowed error, the caller gets whatever _table held at that point, and Found
        ' stays False when the failure came before a match.
        Return _table

    End Function

    ''' <summary>
    ''' Has no body; calling it changes nothing.
    ''' </summary>
    Public Sub EmptyHandler()

    End Sub

    ''' <summary>
    ''' There is no Try block, so a failure in LoadBlacklist propagates to the caller and the
    ''' event-log entry is not written.
    ''' </summary>
    Public Sub LoadBlacklistAndLog()

        Dim _client As New LicenseSoapClient()

        _client.LoadBlacklist()

        CLS_EventLog.WriteToEventLog(StringTable.a(-371853518), StringTable.a(-371853480), EventLogEntryType.Information, StringTable.a(-371853494))

    End Sub

    ''' <summary>
    ''' Writes exactly the same event-log source, message and category as LoadBlacklistAndLog, so
    ''' the two calls cannot be told apart in the log.
    ''' </summary>
    Public Sub LoadIndividualBlacklistAndLog()

        Dim _client As New LicenseSoapClient()

        _client.LoadBlacklistIndividual()

        CLS_EventLog.WriteToEventLog(StringTable.a(-371853518), StringTable.a(-371853480), EventLogEntryType.Information, StringTable.a(-371853494))

    End Sub

    ''' <summary>
    ''' Returns True only when ProjectId is positive and a project with a positive Id is found. In
    ''' that case the project's settings replace the global configuration.
    ''' </summary>
    Public Function ApplyProjectConfig(ProjectId As Integer) As Boolean

        Dim _result As Boolean
        Dim _proxy As CLS_LicenseServiceProxy
        Dim _project As CLS_ProjectInfo

        Try

            If ProjectId > 0 Then

                _proxy = New CLS_LicenseServiceProxy()
                ' The license service is activated before the local lookup, so this call runs even
                ' when the project is found locally.
                _proxy.LicenseServiceActive()

                ' The local system lookup comes first; the license proxy is asked only when it
                ' returns Nothing.
                _project = New CLS_Project().GetProjectFromSys(ProjectId)

                If _project Is Nothing Then
                    _project = _proxy.GetProject(ProjectId)
                End If

                If _project IsNot Nothing AndAlso _project.Id > 0 Then

                    With LORVAVEX.EVRERA.GLOBAL.CONFIG
                        .ProjectName = _project.ConfigurationName
                        .LicenseSerial = _project.LicenseSerial
                        .LicenseObjectId = _project.LicenseObjectId
                        .ProjectCode = CStr(_project.Id)
                        ' Three connection strings are built from three separate server, user,
                        ' password and database sets on the project.
                        .SystemConnectionString = SqlHelper.BuildSQLConnectionString(_project.EbookServer, _project.EbookUser, _project.EbookPassword, _project.EbookDatabase)
                        .EstuderConnectionString = SqlHelper.BuildSQLConnectionString(_project.EstuderServer, _project.EstuderUser, _project.EstuderPassword, _project.EstuderDatabase)
                        .PassConnectionString = SqlHelper.BuildSQLConnectionString(_project.PasswordServer, _project.PasswordUser, _project.PasswordPassword, _project.PasswordDatabase)
                        ' The older-named fields mirror the new ones: CONN_STRING_SIST takes the
                        ' Estuder string and CONN_STRING_BOOK takes the System one.
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString
                    End With

                    ' This is set only after every assignment above succeeds. An exception mid-way
                    ' leaves CONFIG partly updated while the function still returns False.
                    _result = True

                End If

            End If

        Catch _ex As Exception

        End Try

        Return _result

    End Function

    ''' <summary>
    ''' Works on exactly one payment. A Pagos value containing the list separator text is rejected
    ''' with a message before any parsing.
    ''' </summary>
    Public Sub ShowPaymentReport(Pagos As String, Fechas As String)

        Dim _id As Integer = 0
        Dim _format As String = String.Empty

        If Not String.IsNullOrEmpty(Pagos) Then

            If Pagos.Contains(StringTable.a(-371865414)) Then

                MessageBox.Show(String.Format(StringTable.a(-371865438), StringTable.a(-371864547)), StringTable.a(-371859827), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return

            End If

            _format = CLS_DateTime.GetCurrentDateFormatsCustom()

            ' Integer.Parse raises FormatException for non-numeric text; no Try surrounds it, so
            ' the error reaches the caller. An Id of zero or less does nothing.
            _id = Integer.Parse(Pagos)

            If _id > 0 Then

                Dim _date As Date

                ' Fechas is not checked for Nothing, so a null value fails here.
                If Fechas.Contains(StringTable.a(-371865414)) Then
                    Dim _dates As String() = Fechas.Split(","c)
                    If _format <> StringTable.a(-371853448) Then
                        ' Formatting the date with _format and parsing it again keeps only what
                        ' _format prints. CDate must be able to read that text back under the
                        ' current culture.
                        _date = CDate(CDate(_dates(0)).ToString(_format))
                    Else
                        _date = CDate(_dates(0))
                    End If
                ElseIf _format <> StringTable.a(-371853448) Then
                    _date = CDate(CDate(Fechas).ToString(_format))
                Else
                    _date = CDate(Fechas)
                End If

                Dim _pagos As New CLS_InvoicesPagos()
                _pagos.ViewReport(_id, _date)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Unlike ShowPaymentReport, Pagos is passed through as the raw string, so a list of several
    ''' payments is not rejected here.
    ''' </summary>
    Public Sub ShowPaymentXml(Pagos As String, Fechas As String)

        If Not String.IsNullOrEmpty(Pagos) Then

            Dim _date As Date
            Dim _format As String = String.Empty

            _format = CLS_DateTime.GetCurrentDateFormatsCustom()

            If Fechas.Contains(StringTable.a(-371865414)) Then
                Dim _dates As String() = Fechas.Split(","c)
                If _format <> StringTable.a(-371853448) Then
                    _date = CDate(CDate(_dates(0)).ToString(_format))
                Else
                    _date = CDate(_dates(0))
                End If
            ElseIf _format <> StringTable.a(-371853448) Then
                _date = CDate(CDate(Fechas).ToString(_format))
            Else
                _date = CDate(Fechas)
            End If

            Dim _pagos As New CLS_InvoicesPagos()
            _pagos.ViewXML(Pagos, _date)

        End If

    End Sub

    ''' <summary>
    ''' Uses the same date step as the other payment actions and hands Pagos unchanged to
    ''' Export2PDF.
    ''' </summary>
    Public Sub ExportPaymentPdf(Pagos As String, Fechas As String)

        If Not String.IsNullOrEmpty(Pagos) Then

            Dim _date As Date
            Dim _format As String = CLS_DateTime.GetCurrentDateFormatsCustom()

            If Fechas.Contains(StringTable.a(-371865414)) Then
                Dim _dates As String() = Fechas.Split(","c)
                If _format <> StringTable.a(-371853448) Then
                    _date = CDate(CDate(_dates(0)).ToString(_format))
                Else
                    _date = CDate(_dates(0))
                End If
            ElseIf _format <> StringTable.a(-371853448) Then
                _date = CDate(CDate(Fechas).ToString(_format))
            Else
                _date = CDate(Fechas)
            End If

            Dim _pagos As New CLS_InvoicesPagos()
            _pagos.Export2PDF(Pagos, _date)

        End If

    End Sub

    ''' <summary>
    ''' Same flow as ExportPaymentPdf, ending in Export2XML instead.
    ''' </summary>
    Public Sub ExportPaymentXml(Pagos As String, Fechas As String)

        If Not String.IsNullOrEmpty(Pagos) Then

            Dim _date As Date
            Dim _format As String = CLS_DateTime.GetCurrentDateFormatsCustom()

            If Fechas.Contains(StringTable.a(-371865414)) Then
                Dim _dates As String() = Fechas.Split(","c)
                If _format <> StringTable.a(-371853448) Then
                    _date = CDate(CDate(_dates(0)).ToString(_format))
                Else
                    _date = CDate(_dates(0))
                End If
            ElseIf _format <> StringTable.a(-371853448) Then
                _date = CDate(CDate(Fechas).ToString(_format))
            Else
                _date = CDate(Fechas)
            End If

            Dim _pagos As New CLS_InvoicesPagos()
            _pagos.Export2XML(Pagos, _date)

        End If

    End Sub

    ''' <summary>
    ''' Same date step, then SuprimirPago with Pagos as given and True as its second argument.
    ''' </summary>
    Public Sub SuppressPayment(Pagos As String, Fechas As String)

        If Not String.IsNullOrEmpty(Pagos) Then

            Dim _date As Date
            Dim _format As String = CLS_DateTime.GetCurrentDateFormatsCustom()

            If Fechas.Contains(StringTable.a(-371865414)) Then
                Dim _dates As String() = Fechas.Split(","c)
                If _format <> StringTable.a(-371853448) Then
                    _date = CDate(CDate(_dates(0)).ToString(_format))
                Else
                    _date = CDate(_dates(0))
                End If
            ElseIf _format <> StringTable.a(-371853448) Then
                _date = CDate(CDate(Fechas).ToString(_format))
            Else
                _date = CDate(Fechas)
            End If

            Dim _pagos As New CLS_InvoicesPagos()
            _pagos.SuprimirPago(Pagos, True, _date)

        End If

    End Sub

    ''' <summary>
    ''' Same date step, then EvioPagoF with Pagos as given.
    ''' </summary>
    Public Sub SendPaymentNotice(Pagos As String, Fechas As String)

        If Not String.IsNullOrEmpty(Pagos) Then

            Dim _date As Date
            Dim _format As String = CLS_DateTime.GetCurrentDateFormatsCustom()

            If Fechas.Contains(StringTable.a(-371865414)) Then
                Dim _dates As String() = Fechas.Split(","c)
                If _format <> StringTable.a(-371853448) Then
                    _date = CDate(CDate(_dates(0)).ToString(_format))
                Else
                    _date = CDate(_dates(0))
                End If
            ElseIf _format <> StringTable.a(-371853448) Then
                _date = CDate(CDate(Fechas).ToString(_format))
            Else
                _date = CDate(Fechas)
            End If

            Dim _pagos As New CLS_InvoicesPagos()
            _pagos.EvioPagoF(Pagos, _date)

        End If

    End Sub

    ''' <summary>
    ''' Nothing happens for an empty Value.
    ''' </summary>
    Public Sub UpdateEmailAddress(Value As String)

        If Not String.IsNullOrEmpty(Value) Then

            Dim _pagos As New CLS_InvoicesPagos()
            _pagos.UpdateEmail(Value)

            ' The confirmation is shown once UpdateEmail returns, whatever it did; if it throws,
            ' the exception propagates and no message appears.
            MessageBox.Show(StringTable.a(-371853457))

        End If

    End Sub

    ''' <summary>
    ''' The only guard is on Fechas, since the export takes just the parsed date and no payment
    ''' list.
    ''' </summary>
    Public Sub ExportPaymentExcel(Fechas As String)

        If Not String.IsNullOrEmpty(Fechas) Then

            Dim _date As Date
            Dim _format As String = CLS_DateTime.GetCurrentDateFormatsCustom()

            If Fechas.Contains(StringTable.a(-371865414)) Then
                Dim _dates As String() = Fechas.Split(","c)
                If _format <> StringTable.a(-371853448) Then
                    _date = CDate(CDate(_dates(0)).ToString(_format))
                Else
                    _date = CDate(_dates(0))
                End If
            ElseIf _format <> StringTable.a(-371853448) Then
                _date = CDate(CDate(Fechas).ToString(_format))
            Else
                _date = CDate(Fechas)
            End If

            Dim _pagos As New CLS_InvoicesPagos()
            _pagos.ExportToExcelLineal(_date)

        End If

    End Sub

    ''' <summary>
    ''' Like ShowPaymentReport, a Pagos value containing the list separator text is refused with a
    ''' message, but this message comes from a different entry. Pagos is not parsed to a number
    ''' here.
    ''' </summary>
    Public Sub CancelPayment(Pagos As String, Fechas As String)

        If Not String.IsNullOrEmpty(Pagos) Then

            If Pagos.Contains(StringTable.a(-371865414)) Then

                MessageBox.Show(String.Format(StringTable.a(-371854201), StringTable.a(-371864547)), StringTable.a(-371859827), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return

            End If

            Dim _date As Date
            Dim _format As String = CLS_DateTime.GetCurrentDateFormatsCustom()

            If Fechas.Contains(StringTable.a(-371865414)) Then
                Dim _dates As String() = Fechas.Split(","c)
                If _format <> StringTable.a(-371853448) Then
                    _date = CDate(CDate(_dates(0)).ToString(_format))
                Else
                    _date = CDate(_dates(0))
                End If
            ElseIf _format <> StringTable.a(-371853448) Then
                _date = CDate(CDate(Fechas).ToString(_format))
            Else
                _date = CDate(Fechas)
            End If

            Dim _recepcionPagosBAL As New CLS_RecepcionPagosBAL()

            Dim _pagos As New CLS_InvoicesPagos()
            _pagos.CancelarPago(Pagos, True, _date)

        End If

    End Sub

    ''' <summary>
    ''' The date is parsed before the configuration is loaded, so a bad date fails before any
    ''' project lookup.
    ''' </summary>
    Public Sub StampPayments(Pagos As String, Fechas As String)

        If Not String.IsNullOrEmpty(Pagos) Then

            Dim _project As CLS_ProjectInfo
            Dim _date As Date
            Dim _format As String = CLS_DateTime.GetCurrentDateFormatsCustom()
            Dim _config As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
            Dim _dates As String()

            If Fechas.Contains(StringTable.a(-371865414)) Then
                _dates = Fechas.Split(","c)
                If _format <> StringTable.a(-371853448) Then
                    _date = CDate(CDate(_dates(0)).ToString(_format))
                Else
                    _date = CDate(_dates(0))
                End If
            ElseIf _format <> StringTable.a(-371853448) Then
                _date = CDate(CDate(Fechas).ToString(_format))
            Else
                _date = CDate(Fechas)
            End If

            Dim _pagos As New CLS_InvoicesPagos()

            Dim _configBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL =
                New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()

            _config = _configBAL.LoadGeneralConfiguracion()

            Dim _proxy As CLS_LicenseServiceProxy

            ' Without a configuration or with IdSINFProject of zero, stamping still runs, using
            ' whatever value gSinfConnectionString already holds.
            If _config IsNot Nothing AndAlso _config.IdSINFProject > 0 Then

                _proxy = New CLS_LicenseServiceProxy()
                _proxy.LicenseServiceActive()

                ' The project lookup follows the same local-then-proxy order as
                ' ApplyProjectConfig.
                _project = New CLS_Project().GetProjectFromSys(_config.IdSINFProject)

                If _project Is Nothing Then
                    _project = _proxy.GetProject(_config.IdSINFProject)
                End If

                If _project Is Nothing Then

                    MessageBox.Show($"Error: No se encontró el proyecto configurado: {_config.IdSINFProject}", "Información", MessageBoxButtons.OK,
                                    MessageBoxIcon.Exclamation)
                    ' A configured project that cannot be found stops the process before
                    ' TimbradoPagos is called.
                    Return

                End If

                MOD_General.gSinfConnectionString = SqlHelper.BuildSQLConnectionString(_project.EbookServer, _project.EbookUser, _project.EbookPassword, _project.EbookDatabase)

            End If

            _pagos.TimbradoPagos(Pagos, _date)

        End If

    End Sub

    ''' <summary>
    ''' Unlike the other payment actions there is no empty check on Pagos, and a null Fechas fails
    ''' at Contains.
    ''' </summary>
    Public Sub ExportToGuardata(Pagos As String, Fechas As String)

        Dim _pagos As New CLS_InvoicesPagos()
        Dim _date As Date
        Dim _format As String = CLS_DateTime.GetCurrentDateFormatsCustom()

        If Fechas.Contains(StringTable.a(-371865414)) Then
            Dim _dates As String() = Fechas.Split(","c)
            If _format <> StringTable.a(-371853448) Then
                _date = CDate(CDate(_dates(0)).ToString(_format))
            Else
                _date = CDate(_dates(0))
            End If
        ElseIf _format <> StringTable.a(-371853448) Then
            _date = CDate(CDate(Fechas).ToString(_format))
        Else
            _date = CDate(Fechas)
        End If

        _pagos.Export2Guardata2(Pagos, _date)

    End Sub

    Public Sub ShowFec1140Form()

        ' Any exception from creating or showing the form is swallowed without a message.
        Try

            Using _form As New xFEC1140010()
                _form.ShowDialog()
            End Using

        Catch _ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The first argument, if given, sets IsAutomatic through CBool. Text such as "True" or a
    ''' number such as "1" converts; anything else is ignored and the form keeps its own default.
    ''' </summary>
    Public Sub ShowFec1160Form(Args As StringCollection)

        Try

            Using _form As New xFEC1160010()

                If Args IsNot Nothing AndAlso Args.Count > 0 Then

                    Try
                        _form.IsAutomatic = CBool(Args(0))
                    Catch _argEx As Exception

                    End Try

                End If

                _form.ShowDialog()

            End Using

        Catch _ex As Exception

            ' Failures outside the argument conversion are shown to the user rather than
            ' re-thrown.
            MessageBox.Show(String.Format(StringTable.a(-371854331), _ex.Message), StringTable.a(-371860034), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try

    End Sub

#End Region

End Module
