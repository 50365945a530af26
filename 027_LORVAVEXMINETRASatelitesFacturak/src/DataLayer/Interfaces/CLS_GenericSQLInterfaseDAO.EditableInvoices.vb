' Reads and updates invoice rows in MINETRA.Interfase_FACTURAK and its detail table.
' GetEditableInvoicesToProcess lists rows whose status mentions EDICION.
' GetEditableGenericSQLOperation loads one invoice header and its detail lines into an operation
' object. UpdateEditableInvoiceToProcess writes edited payment fields back and sets the status to
' 'SIN EDICION'. getFacturaRel and getFacturaRelByNoControl fetch one related invoice row within a
' book. Every query is built as SQL text with single quotes doubled in string values, and every
' public method writes failures to the console and rethrows them wrapped with
' errLorvavexException.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Returns a fixed set of columns for every row whose status text contains EDICION anywhere,
    ''' since the LIKE pattern has wildcards on both sides. It takes no parameters, so every caller
    ''' gets the same result set.
    ''' </summary>
    Public Function GetEditableInvoicesToProcess() As DataTable
        Try
            Dim strSql As New StringBuilder
            strSql.AppendLine(String.Format("SELECT {0}", COL_ID))
            strSql.AppendLine(String.Format(", {0}", COL_FACTURAKESTATUS))
            strSql.AppendLine(String.Format(", {0}", COL_FACTURAKFOLIO_FISCAL))
            strSql.AppendLine(String.Format(", {0}", COL_FACTURAKNUM_CONTROL))
            strSql.AppendLine(String.Format(", {0}", COL_FACTURAKSUCURSAL_ID))
            strSql.AppendLine(String.Format(", {0}", COL_FACTURAKOBSERVACIONES_1))
            strSql.AppendLine(String.Format(", {0}", COL_FACTURAKSERIE))
            strSql.AppendLine(String.Format(", {0}", COL_FACTURAKFECHA))
            strSql.AppendLine(String.Format(", {0}", COL_FACTURAKOBSERVACIONES_2))
            strSql.AppendLine(String.Format(", {0}", COL_FACTURAKOBSERVACIONES_3))
            strSql.AppendLine("FROM MINETRA.Interfase_FACTURAK WHERE FACTURAKESTATUS LIKE '%EDICION%'")

            Return SqlHelper.ExecuteDatatable(strSql.ToString, ConnectionString, 350)
        Catch ex As Exception
            ' The wrapped message is printed before it is thrown. The new exception carries only
            ' the original message, not the original exception as InnerException.
            Console.WriteLine(String.Format(Me.errLorvavexException, ex.Message))
            Throw New Exception(String.Format(Me.errLorvavexException, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Looks up one header row by control number, series and invoice date. If a row is found, it
    ''' returns a new operation built from that row with its detail lines attached. If no row
    ''' matches, the object passed in is returned unchanged. A Nothing argument raises
    ''' errSolicitudDescargaSQLNoEspecificada, which this method's own Catch then wraps again.
    ''' </summary>
    Public Function GetEditableGenericSQLOperation(SQLOperation As CLS_InterfaseGenericOperationInfo) As CLS_InterfaseGenericOperationInfo
        Try
            If Not SQLOperation Is Nothing Then
                With SQLOperation
                    Dim strSql As New StringBuilder
                    ' Doubling single quotes keeps a value from ending the SQL literal early: a
                    ' control number A'B is sent as 'A''B'.
                    strSql.AppendLine(String.Format("SELECT * FROM MINETRA.Interfase_FACTURAK WHERE {0}='{1}'", COL_FACTURAKNUM_CONTROL, Replace(.NumeroControl, "'", "''")))
                    strSql.AppendLine(String.Format("AND {0}='{1}'", COL_FACTURAKSERIE, Replace(.Serie.Serie, "'", "''")))
                    ' FechaFactura is embedded as text produced by Format with _FORMAT_DATE_SQL
                    ' rather than passed as a parameter.
                    strSql.AppendLine(String.Format("AND {0}='{1}'", COL_FACTURAKFECHA, Format(.FechaFactura, _FORMAT_DATE_SQL)))
                    Dim dtGenericSql = SqlHelper.ExecuteDatatable(strSql.ToString, ConnectionString)
                    If Not dtGenericSql Is Nothing Then
                        If dtGenericSql.Rows.Count > 0 Then
                            ' Only the first matching row is used, even if several rows share the
                            ' same control number, series and date. SQLOperation is reassigned
                            ' here, so from now on it points to the freshly populated object,
                            ' while the With block still refers to the caller's instance.
                            SQLOperation = PopulateGenericOperationInfo(dtGenericSql.Rows(0))
                            ' Copy gives the operation its own DataTable with every column of the
                            ' header query, independent of dtGenericSql.
                            SQLOperation.dtFacturaEncabezado = dtGenericSql.Copy
                            Dim strSql_Detalle As New StringBuilder
                            ' Detail lines are linked through FACTURAK_ID to the COL_ID value of
                            ' the same first header row.
                            strSql_Detalle.AppendLine(String.Format("SELECT * FROM MINETRA.Interfase_FACTURAK_Detalle WHERE FACTURAK_ID='{0}'", dtGenericSql.Rows(0).Item(COL_ID)))
                            Dim dtGenericSql_Detalle = SqlHelper.ExecuteDatatable(strSql_Detalle.ToString, ConnectionString)
                            If Not dtGenericSql_Detalle Is Nothing Then
                                If dtGenericSql_Detalle.Rows.Count > 0 Then
                                    SQLOperation.dtFacturaDetalle = dtGenericSql_Detalle.Copy
                                    For Each detailRow As DataRow In dtGenericSql_Detalle.Rows
                                        ' Each detail row is mapped with the header's currency and
                                        ' exchange rate, with Paridad converted to Double for the
                                        ' mapper. When the detail query returns no rows, Detalle
                                        ' and dtFacturaDetalle stay as
                                        ' PopulateGenericOperationInfo left them.
                                        SQLOperation.Detalle.Add(MapBuild_OperacionDetalleInfo(detailRow, SQLOperation.Moneda, Convert.ToDouble(SQLOperation.Paridad)))
                                    Next
                                End If
                            End If
                        End If
                    End If
                End With
                Return SQLOperation
            Else
                Throw New Exception(errSolicitudDescargaSQLNoEspecificada)
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format(errLorvavexException, ex.Message))
            Throw New Exception(String.Format(errLorvavexException, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row whose fiscal folio equals UUID within book BookId. It uses ConnString
    ''' when that is not blank and the class ConnectionString otherwise. The format string puts the
    ''' book in {0} and the folio in {1}, so BookId 7 and UUID ab'c give facturakfolio_fiscal =
    ''' 'ab''c' and libro_id = 7. No match throws, and the Catch rewraps that message as well.
    ''' </summary>
    Public Function getFacturaRel(ByVal UUID As String, BookId As Integer, Optional ByVal ConnString As String = "") As DataRow
        Try
            Dim sqlFactorRel As String = "select * from minetra.interfase_facturak where facturakfolio_fiscal = '{1}' and libro_id = {0}"
            Dim dtAuxResultFactura As DataTable = Nothing
            Dim drFacturaRelResult As DataRow
            dtAuxResultFactura = SqlHelper.ExecuteDatatable(String.Format(sqlFactorRel, BookId, Replace(UUID, "'", "''")), If(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
            If Not dtAuxResultFactura Is Nothing AndAlso dtAuxResultFactura.Rows.Count > 0 Then
                Dim drFacturaRel As DataRow = dtAuxResultFactura.Rows(0)
                drFacturaRelResult = drFacturaRel
            Else
                Throw New Exception("No se pudo encontrar la feactura relacionada.")
            End If
            Return drFacturaRelResult

        Catch ex As Exception
            Console.WriteLine(String.Format(errLorvavexException, ex.Message))
            Throw New Exception(String.Format(errLorvavexException, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as getFacturaRel, but matched on the control number. The same placeholder order,
    ''' connection choice and not-found exception apply.
    ''' </summary>
    Public Function getFacturaRelByNoControl(ByVal NoControl As String, BookId As Integer, Optional ByVal ConnString As String = "") As DataRow
        Try
            Dim sqlFactorRel As String = "select * from minetra.interfase_facturak where facturaknum_control = '{1}' and libro_id = {0}"
            Dim dtAuxResultFactura As DataTable = SqlHelper.ExecuteDatatable(String.Format(sqlFactorRel, BookId, Replace(NoControl, "'", "''")), If(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
            Dim drFacturaRelResult As DataRow
            If Not dtAuxResultFactura Is Nothing AndAlso dtAuxResultFactura.Rows.Count > 0 Then
                Dim drFacturaRel As DataRow = dtAuxResultFactura.Rows(0)
                drFacturaRelResult = drFacturaRel
            Else
                Throw New Exception("No se pudo encontrar la feactura relacionada.")
            End If
            Return drFacturaRelResult

        Catch ex As Exception
            Console.WriteLine(String.Format(errLorvavexException, ex.Message))
            Throw New Exception(String.Format(errLorvavexException, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Sets the status to 'SIN EDICION' and overwrites payment form, payment conditions, payment
    ''' method, account number and receiver email from SQLOperation. The row is selected by control
    ''' number and FolioSerie, with no date in the filter, so every row sharing that pair is
    ''' updated. The result is whatever SqlHelper.ExecuteNonQuery returns.
    ''' </summary>
    Public Function UpdateEditableInvoiceToProcess(SQLOperation As CLS_InterfaseGenericOperationInfo) As Integer
        Try
            Dim strSql As New StringBuilder("UPDATE MINETRA.Interfase_FACTURAK")
            strSql.AppendLine()
            strSql.AppendLine("SET FACTURAKESTATUS='SIN EDICION'")
            strSql.AppendLine("")
            strSql.AppendLine(String.Format(",{0}='{1}'", COL_FACTURAKFORMAPAGO, Replace(SQLOperation.FormaPago, "'", "''")))
            strSql.AppendLine(String.Format(",{0}='{1}'", COL_FACTURAKCONDIFONESPAGO, Replace(SQLOperation.CondicionesPago, "'", "''")))
            strSql.AppendLine(String.Format(",{0}='{1}'", COL_FACTURAKMETODOPAGO, Replace(SQLOperation.MetodoPago, "'", "''")))
            ' NumCtaPago goes through ToString before quoting, so it is written as text whatever
            ' its type.
            strSql.AppendLine(String.Format(",{0}='{1}'", COL_FACTURAKNUM_CTA_PAGO, Replace(SQLOperation.NumCtaPago.ToString, "'", "''")))
            strSql.AppendLine(String.Format(",{0}='{1}'", COL_FACTURAKEMAIL, Replace(SQLOperation.Receptor.Email, "'", "''")))
            ' WHERE starts on a new line because the last AppendLine ended the SET list with a
            ' line break. Only the two values pass through quote doubling.
            strSql.Append(String.Format("WHERE " & COL_FACTURAKNUM_CONTROL & "='{0}' AND " & COL_FACTURAKSERIE & "='{1}' ", Replace(SQLOperation.NumeroControl, "'", "''"), Replace(SQLOperation.FolioSerie, "'", "''")))
            strSql.Append(String.Format("{0}", String.Empty))
            strSql.ToString()
            Return SqlHelper.ExecuteNonQuery(strSql.ToString, ConnectionString)
        Catch ex As Exception
            Console.WriteLine(String.Format(errLorvavexException, ex.Message))
            Throw New Exception(String.Format(errLorvavexException, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Fills operation.Complemento with the used-vehicle and foreign-trade complements looked up by
    ''' operation.Id, creating the container first when it is absent. Both DAOs use this class's
    ''' ConnectionString. It returns 1 whenever no exception occurs, including when operation is
    ''' Nothing and nothing is loaded.
    ''' </summary>
    Private Function ProcessComplementos(ByVal operation As CLS_InterfaseGenericOperationInfo) As Integer
        Try
            Dim _result As Integer = 0
            'Se ingreso un parametro.
            If operation IsNot Nothing Then
                Dim vdao As New CLS_VehiculosUsadosDAO With {.ConnectionString = ConnectionString}
                Dim cceDAO As New CLS_ComercioExteriorDAO With {.ConnectionString = ConnectionString}

                If operation.Complemento Is Nothing Then
                    operation.Complemento = New CLS_ComplementoInfo
                End If
                ' Both assignments replace whatever the complement held before, whatever the
                ' lookups return.
                operation.Complemento.VehiculoUsado = vdao.GetComplementoByGenericId(operation.Id)
                operation.Complemento.CCE = cceDAO.GetComplementoByGenericId(operation.Id)
            End If
            _result = 1
            'Retornar resultado.
            Return _result
        Catch ex As Exception
            'Se produjo un error.
            Throw ex
        End Try
    End Function

End Class
End Namespace
