' Four late-bound helpers act on a parent form passed as Object, reaching its members through
' CallByName with names taken from StringLookup.dc. Each helper reads key values from a nested
' object of the form, or from a grid row, and runs a SQL query through SqlHelper.ExecuteDatatable
' on the system connection string. It then uses the first returned row to flip flags, call a form
' method, call Funciones.frmPagosAfacturas, or write amounts back into the grid. ApplyPaymentRows
' and OpenPaymentInvoices run the same lookup query for the same transaction code. Every helper
' catches its own exceptions and reports them in a MessageBox instead of rethrowing.
Imports System.Windows.Forms

Partial Public Class xBook

    ''' <summary>
    ''' Reads the transaction code and loads its row. When the system setting matches the expected
    ''' value, it sets paired Boolean flags on three named members according to the payment type,
    ''' then calls one more method for three status values. No Return is reached, so the function
    ''' yields the Boolean default, False, on every path.
    ''' </summary>
    Private Shared Function ApplyPaymentRows(ByVal frmPadre As Object, ByVal ByPararm As Object) As Boolean

        Try
            Dim vTipoPago As String
            Dim DATA_UPDATE As DataTable
            Dim DATA_SERIE As DataTable
            Dim vEstado As String
            Dim vCodigoTran As String = String.Empty
            'codigo tran
            If Not CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get) Is Nothing Then
                vCodigoTran = CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078700605)).ToString.Trim
            End If

            If Not String.IsNullOrEmpty(vCodigoTran) Then
                DATA_UPDATE = Nothing
                ' The SQL text is four looked-up fragments around the code. Doubling single quotes
                ' keeps a quote inside the code from closing the string literal early. Only the
                ' first returned row is used.
                DATA_UPDATE = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(StringLookup.dc(1078701520) & StringLookup.dc(1078701548) & vCodigoTran.Replace("'", "''") & StringLookup.dc(1078701007) & StringLookup.dc(1078701453), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                If Not DATA_UPDATE Is Nothing Then
                    If DATA_UPDATE.Rows.Count > 0 Then

                        Dim vMetodoNumeroTran As String = StringLookup.dc(1078663543)
                        DATA_SERIE = Nothing
                        ' A second, parameterless query supplies a setting from its first row. If
                        ' it returns no row, vMetodoNumeroTran keeps its initial value, so the
                        ' flag block below still runs.
                        DATA_SERIE = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(StringLookup.dc(1078593847), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                        If Not DATA_SERIE Is Nothing Then
                            If DATA_SERIE.Rows.Count > 0 Then
                                vMetodoNumeroTran = DATA_SERIE.Rows(0).Item(StringLookup.dc(1078593733)).ToString.Trim
                            End If
                        End If

                        ' Flags are set only when the setting equals that same initial value. Any
                        ' other setting skips straight to the status check.
                        If vMetodoNumeroTran = StringLookup.dc(1078663543) Then
                            vTipoPago = String.Empty
                            vTipoPago = DATA_UPDATE.Rows(0).Item(StringLookup.dc(1078593762)).ToString.Trim
                            ' An empty payment type falls back to the same value as the first Case
                            ' label, so a blank column is handled as that case.
                            If vTipoPago.ToString.Trim = String.Empty Then
                                vTipoPago = StringLookup.dc(1078657794)
                            End If

                            ' In every case, each of the three field names gets opposite Booleans
                            ' from the two methods. For example, in the first case the first
                            ' method gets False and the second gets True for all three. The third
                            ' case is the second case with the two methods' flags swapped. A type
                            ' matching no label changes nothing.
                            Select Case vTipoPago
                                Case StringLookup.dc(1078657794)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078593668), CallType.Method, StringLookup.dc(1078719595), False)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078593668), CallType.Method, StringLookup.dc(1078719511), False)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078593668), CallType.Method, StringLookup.dc(1078593627), False)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078719595), True)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078719511), True)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078593627), True)
                                Case StringLookup.dc(1078593676)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078593668), CallType.Method, StringLookup.dc(1078719595), False)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078593668), CallType.Method, StringLookup.dc(1078719511), False)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078593668), CallType.Method, StringLookup.dc(1078593627), True)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078719595), True)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078719511), True)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078593627), False)
                                Case StringLookup.dc(1078662327)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078593668), CallType.Method, StringLookup.dc(1078719595), True)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078593668), CallType.Method, StringLookup.dc(1078719511), True)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078593668), CallType.Method, StringLookup.dc(1078593627), False)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078719595), False)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078719511), False)
                                    CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078593627), True)
                            End Select
                        End If

                        ' The status check runs whether or not flags were set, as long as the
                        ' transaction row exists.
                        vEstado = String.Empty
                        vEstado = DATA_UPDATE.Rows(0).Item(StringLookup.dc(1078701492)).ToString.Trim
                        ' Matching any one of the three status values triggers the call, which
                        ' passes two fixed looked-up arguments.
                        If vEstado = StringLookup.dc(1078701477) Or vEstado = StringLookup.dc(1078701405) Or vEstado = StringLookup.dc(1078701397) Then
                            CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078701269), StringLookup.dc(1078701389))
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors end up here, including MissingMemberException from CallByName when a
            ' looked-up name is absent. Flags already changed before the error stay changed.
            MessageBox.Show(String.Format(StringLookup.dc(1078593610), ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Reads one field through the parameterized getter. If the value is not empty, it passes it as
    ''' the second argument to a method whose first argument is fixed. Returns False on every path.
    ''' </summary>
    Private Shared Function ReadFieldAndInvoke(ByVal frmPadre As Object, ByVal ByPararm As Object) As Boolean

        Dim vValor As String

        Try
            vValor = String.Empty
            ' The guard tests the same nested object as the other helpers. The read and the method
            ' call below go through a different property of the first-level object.
            If Not CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get) Is Nothing Then
                vValor = CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078593642), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078593554)).ToString.Trim
            End If

            ' Whitespace-only values are trimmed to empty and skip the call.
            If Not String.IsNullOrEmpty(vValor) Then
                CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078593642), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078593537), vValor)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.dc(1078593580), ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Calls frmPagosAfacturas for one transaction when its payment type matches one looked-up
    ''' value, choosing the currency from a status-specific query. Returns True when it finishes
    ''' without error, and the default False when an exception is caught.
    ''' </summary>
    Private Shared Function OpenPaymentInvoices(ByVal frmPadre As Object, ByVal ByPararm As Object) As Boolean

        Try

            Dim DATA_SEEK As DataTable
            Dim vCodigoTran As String = String.Empty
            Dim vNumeroSerieTran As String = String.Empty
            Dim vCodigoMoneda As String = StringLookup.dc(1078657395)
            Dim DATA_UPDATE As DataTable
            Dim vEstado As String
            ' Captured once at entry and passed on as the date argument.
            Dim vFechaEntrega As DateTime = DateAndTime.Now

            'Obtener codigo y numero de serie
            If Not CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get) Is Nothing Then
                vCodigoTran = CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078700605)).ToString.Trim
                ' The series number is read with the same getter as the code, using the field name
                ' that ApplyPaymentRows passes as its first flag target.
                vNumeroSerieTran = CallByName(CallByName(CallByName(frmPadre, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078719595)).ToString.Trim
            End If

            ' Both values must be present before the transaction row is queried.
            If Not String.IsNullOrEmpty(vCodigoTran) And Not String.IsNullOrEmpty(vNumeroSerieTran) Then
                DATA_UPDATE = Nothing
                DATA_UPDATE = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(StringLookup.dc(1078701520) & StringLookup.dc(1078701548) & vCodigoTran.Replace("'", "''") & StringLookup.dc(1078701007) & StringLookup.dc(1078701453), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                If Not DATA_UPDATE Is Nothing Then
                    If DATA_UPDATE.Rows.Count > 0 Then
                        vEstado = String.Empty
                        Dim vTipoPago As String = DATA_UPDATE.Rows(0).Item(StringLookup.dc(1078593762)).ToString.Trim
                        vEstado = DATA_UPDATE.Rows(0).Item(StringLookup.dc(1078701492)).ToString.Trim

                        ' Only this payment type proceeds; it is the same value as the third Case
                        ' in ApplyPaymentRows. Other types fall through to Return True without
                        ' doing anything else.
                        If vTipoPago = StringLookup.dc(1078662327) Then
                            DATA_SEEK = Nothing
                            ' Both status values tested here are among the three that
                            ' ApplyPaymentRows checks. Each selects a query that shares only its
                            ' closing fragment with the other, and both read the currency from the
                            ' same column of the first row.
                            If vEstado = StringLookup.dc(1078701477) Then
                                DATA_SEEK = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(StringLookup.dc(1078594513) & vCodigoTran.Replace("'", "''") & StringLookup.dc(1078594459) & vNumeroSerieTran.Replace("'", "''") & StringLookup.dc(1078594448), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                                If Not DATA_SEEK Is Nothing Then
                                    If DATA_SEEK.Rows.Count > 0 Then
                                        vCodigoMoneda = DATA_SEEK.Rows(0).Item(StringLookup.dc(1078594466)).ToString.Trim
                                    End If
                                End If
                            End If
                            If vEstado = StringLookup.dc(1078701405) Then
                                DATA_SEEK = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(StringLookup.dc(1078594390) & vCodigoTran.Replace("'", "''") & StringLookup.dc(1078594409) & vNumeroSerieTran.Replace("'", "''") & StringLookup.dc(1078594448), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                                If Not DATA_SEEK Is Nothing Then
                                    If DATA_SEEK.Rows.Count > 0 Then
                                        vCodigoMoneda = DATA_SEEK.Rows(0).Item(StringLookup.dc(1078594466)).ToString.Trim
                                    End If
                                End If
                            End If

                            ' The currency ends up as the initial default for a third status, an
                            ' empty result, or a blank column. The call still happens; for
                            ' example, a status matching neither test passes that default
                            ' currency.
                            If vCodigoMoneda.ToString.Trim = String.Empty Then
                                vCodigoMoneda = StringLookup.dc(1078657395)
                            End If

                            ' The call happens before Return True. If it throws, the handler below
                            ' reports the error and the method returns False.
                            LORVAVEX.EVRERA.Funciones.frmPagosAfacturas(vCodigoTran, vNumeroSerieTran, vCodigoMoneda, vFechaEntrega, True)
                            Return True
                        End If
                    End If
                End If
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show(StringLookup.dc(1078594401) & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Prices the grid's current row. It reads the currency from another property of the form,
    ''' looks up the row by its identifier cell, and writes the currency and the matching price into
    ''' two cells. Returns False on every path because no Return is reached.
    ''' </summary>
    Private Shared Function FillGridRowAmounts(ByVal frmPadre As Object, ByVal ByPararm As Object) As Boolean

        Try
            Dim vMoneda As String
            Dim vGrid As DataGridView = Nothing
            vMoneda = String.Empty
            Dim DATA_PRECIO As DataTable
            Dim vImporte As Double
            Dim vCodigo As String = String.Empty
            Dim vIdentificador As String = String.Empty
            vImporte = 0.0

            If Not CallByName(frmPadre, StringLookup.dc(1078660334), CallType.Get) Is Nothing Then
                Try
                    ' If ByPararm is not a DataGridView, the message is shown and vGrid stays
                    ' Nothing. The next use of vGrid then throws, and the outer handler shows the
                    ' same message format again.
                    vGrid = CType(ByPararm, DataGridView)
                Catch ex As Exception
                    MessageBox.Show(String.Format(StringLookup.dc(1078594350), ex.Message))
                End Try
                vMoneda = CallByName(CallByName(frmPadre, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078594255)).ToString.Trim
                ' The code cell only gates the lookup; the query itself uses a different cell,
                ' read below. A Nothing cell value or a missing current row throws into the outer
                ' handler.
                If vGrid.CurrentRow.Cells(StringLookup.dc(1078594298)).Value.ToString.Trim <> String.Empty Then
                    vCodigo = vGrid.CurrentRow.Cells(StringLookup.dc(1078594298)).Value.ToString.Trim
                End If
            End If

            ' If the form property was Nothing, vCodigo stays empty and nothing is written.
            If Not String.IsNullOrEmpty(vCodigo) Then
                If String.IsNullOrEmpty(vMoneda) Then
                    ' The default currency equals the first Case label below, so an empty currency
                    ' is priced from the first price column.
                    vMoneda = StringLookup.dc(1078657532)
                End If
                vIdentificador = vGrid.CurrentRow.Cells(StringLookup.dc(1078594276)).Value.ToString.Trim
                DATA_PRECIO = Nothing
                ' The identifier is wrapped in single quotes, with embedded quotes doubled, and
                ' appended to the looked-up query prefix.
                DATA_PRECIO = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(StringLookup.dc(1078594197) & "'" & vIdentificador.Replace("'", "''") & "'", LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                If Not DATA_PRECIO Is Nothing Then
                    If DATA_PRECIO.Rows.Count > 0 Then
                        ' Each currency picks its own price column from the first row. CDbl parses
                        ' the text with the current culture and throws on an empty value. A
                        ' currency matching no label leaves vImporte at 0.0, and that zero is
                        ' still written.
                        Select Case vMoneda
                            Case StringLookup.dc(1078657532)
                                vImporte = CDbl(DATA_PRECIO.Rows(0).Item(StringLookup.dc(1078711229)).ToString.Trim)
                            Case StringLookup.dc(1078593676)
                                vImporte = CDbl(DATA_PRECIO.Rows(0).Item(StringLookup.dc(1078594215)).ToString.Trim)
                            Case StringLookup.dc(1078662327)
                                vImporte = CDbl(DATA_PRECIO.Rows(0).Item(StringLookup.dc(1078594128)).ToString.Trim)
                        End Select
                        ' Both cells are written only when the price query returns a row;
                        ' otherwise the grid keeps its old values.
                        vGrid.CurrentRow.Cells(StringLookup.dc(1078594173)).Value = vMoneda
                        vGrid.CurrentRow.Cells(StringLookup.dc(1078657960)).Value = vImporte
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any error from grid access, the query or CDbl ends up here; cell writes that already
            ' happened are kept.
            MessageBox.Show(String.Format(StringLookup.dc(1078594350), ex.Message))
        End Try

    End Function

End Class
