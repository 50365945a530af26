' Loads a sales order (o.v) header and its invoicing detail lines by control number into a
' CLS_InterfaseGenericOperationInfo, with an overload that also filters by series. Each overload
' builds a filter on the control-number column, runs it through SqlHelper.ExecuteDatatable and
' maps the first returned row into the operation. It then runs the
' GET_PRESUPUESTOS_FACTURACION_BY_PEDIDO resource query and maps each detail row using the
' header's currency and parity. Any failure is rethrown as a new Exception whose message is
' prefixed with "Interface fails >> ".
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO
        Public Function GetGenericSQLOperation(NoControl As String) As CLS_InterfaseGenericOperationInfo
            Dim tableOrdenVenta As DataTable '#Cabecera de la o.v
            Dim operacion As CLS_InterfaseGenericOperationInfo = Nothing

            Try
                Dim strWhere As String = ""
                Dim sb As New StringBuilder

                ' Single quotes in NoControl are doubled, so a value such as O'1 becomes O''1 and
                ' stays inside the quoted literal.
                sb.AppendLine(String.Format("o.{0} = '{1}'", CLS_PedidosInfo.COLUMN_NO_CONTROL_PEDIDO, Replace(NoControl, "'", "''")))
                sb.AppendLine(String.Format("", strWhere))

                ' The same variable is later reused for the detail query result.
                tableOrdenVenta = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString)

                If tableOrdenVenta IsNot Nothing Then

                    If tableOrdenVenta.Rows.Count > 0 Then
                        'pasa la cabecera de la o.v

                        operacion = Me.PopulateGenericOperationInfo(tableOrdenVenta.Rows(0))
                        ' Keeps a copy of the whole header table on the operation, alongside the
                        ' fields mapped from row 0.
                        operacion.dtFacturaEncabezado = tableOrdenVenta.Copy()

                        '#Recupera los articulos de las facturacion
                        Dim strQueryDetalle As New StringBuilder

                        ' The template's {0} is filled with the control number read back from the
                        ' first header row, not with the raw parameter. Any header rows after the
                        ' first are ignored.
                        strQueryDetalle.AppendLine(String.Format(My.Resources.GET_PRESUPUESTOS_FACTURACION_BY_PEDIDO,
                                                                                tableOrdenVenta.Rows(0)(CLS_PedidosInfo.COLUMN_NO_CONTROL_PEDIDO)))


                        tableOrdenVenta = SqlHelper.ExecuteDatatable(strQueryDetalle.ToString(), ConnectionString)

                        If tableOrdenVenta IsNot Nothing Then
                            If tableOrdenVenta.Rows.Count > 0 Then


                                operacion.dtFacturaDetalle = tableOrdenVenta.Copy()

                                For Each rowArticulos As DataRow In tableOrdenVenta.Rows
                                    ' Detail mapping depends on Moneda and Paridad, so the header
                                    ' must be populated first.
                                    operacion.Detalle.Add(Me.MapBuild_OperacionDetalleInfo(rowArticulos, operacion.Moneda, operacion.Paridad))
                                Next

                            End If
                        End If
                        ' Runs whenever a header row was found, even if the detail query returned
                        ' no rows.
                        CompleteInfoGeneric(operacion)
                    End If
                End If

            Catch ex As Exception
                ' Callers receive a plain Exception carrying only this prefixed message.
                Dim msg As String = String.Format("Interface fails >> {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            ' Nothing is returned when the header query yields no table or no rows.
            Return operacion
        End Function

        Public Function GetGenericSQLOperation(NoControl As String, Serie As String) As CLS_InterfaseGenericOperationInfo
            Dim tableOrdenVenta As DataTable '#Cabecera de la o.v
            Dim operacion As CLS_InterfaseGenericOperationInfo = Nothing

            Try
                ' Null or empty arguments throw inside the Try, so they reach the caller wrapped
                ' with the same prefix.
                If String.IsNullOrEmpty(NoControl) OrElse String.IsNullOrEmpty(Serie) Then Throw New Exception("Los parametros NoControl y Serie sno puede ser enviados en blanco")
                Dim sb As New StringBuilder

                sb.AppendLine(String.Format("o.{0} = '{1}'", CLS_PedidosInfo.COLUMN_NO_CONTROL_PEDIDO, Replace(NoControl, "'", "''")))
                ' Adds the series condition on the fd alias, so the header query must return rows
                ' matching both the control number and the series.
                sb.AppendLine(String.Format("AND fd.{0} = '{1}'", CLS_FacturasDetalleInfo.COLUMN_SERIE_FD, Replace(Serie, "'", "''")))

                tableOrdenVenta = SqlHelper.ExecuteDatatable(sb.ToString, ConnectionString)

                If tableOrdenVenta IsNot Nothing Then

                    If tableOrdenVenta.Rows.Count > 0 Then
                        'pasa la cabecera de la o.v

                        operacion = Me.PopulateGenericOperationInfo(tableOrdenVenta.Rows(0))

                        '#Recupera los articulos de las facturacion
                        Dim strQueryDetalle As New StringBuilder

                        ' Unlike the single-argument overload, this path stores no copies of the
                        ' header or detail tables.
                        strQueryDetalle.AppendLine(String.Format(My.Resources.GET_PRESUPUESTOS_FACTURACION_BY_PEDIDO,
                                                                                tableOrdenVenta.Rows(0)(CLS_PedidosInfo.COLUMN_NO_CONTROL_PEDIDO)))
                        tableOrdenVenta = SqlHelper.ExecuteDatatable(strQueryDetalle.ToString(), ConnectionString)

                        If tableOrdenVenta IsNot Nothing Then
                            If tableOrdenVenta.Rows.Count > 0 Then

                                ' Each detail row is mapped with the header's Moneda and Paridad.
                                For Each rowArticulos As DataRow In tableOrdenVenta.Rows
                                    operacion.Detalle.Add(Me.MapBuild_OperacionDetalleInfo(rowArticulos, operacion.Moneda, operacion.Paridad))
                                Next
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("Interface fails >> {0}", ex.Message)
                Console.WriteLine(msg)
                ' CompleteInfoGeneric is not called in this overload, so the operation is returned
                ' as mapped.
                Throw New Exception(msg)
            End Try
            Return operacion
        End Function
    End Class
End Namespace
