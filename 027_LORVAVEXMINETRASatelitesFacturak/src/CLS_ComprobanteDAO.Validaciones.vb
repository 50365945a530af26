Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    Public Function GetComprobante2(ByVal UUID As String, ByVal BooId As Integer) As CLS_ComprobanteInfo

        Dim HeaderTableName As String
        Dim Query As StringBuilder
        Dim Header As CLS_ComprobanteInfo = Nothing

        Try
            If Not String.IsNullOrEmpty(UUID) AndAlso BooId > 0 Then

                HeaderTableName = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(BooId)
                If String.IsNullOrEmpty(HeaderTableName) Then Throw New Exception(String.Format("No existe el libro con id={0}", BooId))

                Query = New StringBuilder

                Query.AppendLine(String.Format("
SELECT
    {0}
FROM {1}
WHERE {2} = '{3}'",
                GetComprobanteFieldList(False), HeaderTableName, "c_UUID", UUID.Replace("'", "''")))

                Dim dtComprobante As DataTable = SqlHelper.ExecuteDatatable(Query.ToString, ConnectionString)
                If dtComprobante IsNot Nothing AndAlso dtComprobante.Rows.Count > 0 Then
                    Header = GetComprobante(dtComprobante.Rows(0))
                End If
            Else
                Throw New Exception("Debe especificarse el UUID")
            End If

        Catch ex As Exception
            Dim message = String.Format("Error al consultar el comprobante. Detalles: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try

        Return Header
    End Function

    Public Function GetComprobanteByNum_DocFecha(ByVal Num_Doc As String, ByVal FechaAlta As Date) As CLS_ComprobanteInfo
        Dim Query As StringBuilder
        Dim dtRes As DataTable
        Dim Header As CLS_ComprobanteInfo = Nothing
        Try
            If Not String.IsNullOrEmpty(Num_Doc) Then
                Dim Ye As String = Format(FechaAlta.Year, "0000")
                Dim Me1 As String
                Dim Me2 As Integer
                Me1 = String.Format("0{0}", FechaAlta.Month)
                Me2 = FechaAlta.Month
                Dim Mes As String = IIf(FechaAlta.Month < 10, Me1, Me2.ToString)
                Dim HeaderTableName As String = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(String.Format("{0}{1}{2}", "CFD", Ye, Mes))
                Query = New StringBuilder
                Query.AppendLine(String.Format("Select * From {0} Where c_Num_Doc = '{1}'", HeaderTableName, If(Num_Doc, String.Empty).Replace("'", "''")))
                If String.IsNullOrEmpty(Query.ToString.Trim) Then
                    'no seguir
                Else
                    dtRes = SqlHelper.ExecuteDatatable(Query.ToString, ConnectionString, 90)
                End If
                If dtRes IsNot Nothing AndAlso dtRes.Rows.Count > 0 Then
                    Header = GetComprobante(dtRes.Rows(0))
                End If
            Else
                Throw New Exception("Debe especificarse el UUID")
            End If
        Catch ex As Exception
            Dim message = String.Format("Error al consultar el GetComprobanteByNum_DocFecha. Detalles: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try

        Return Header
    End Function

    Function FolioRepetidoBMensual(ByVal FolioNumber As String, ByVal Fecha As Date) As Boolean

        Dim Query As StringBuilder
        Dim Result As Boolean = False
        Try
            Using _SQLCmd As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Query = New StringBuilder
                Query.AppendFormat("	Select top 1 *	From eBook.bookTpl	Where bookTpl.body_Fil = '{0}'		and bookTpl.Header_Col = '{1}'", Fecha.Year, Fecha.Month.ToString.PadLeft(2, "0"))
                Dim dtResult As DataTable = _SQLCmd.ExecuteDatable(Query.ToString)
                If dtResult.Rows.Count > 0 Then
                    Query.Clear()
                    Query.AppendFormat("Select top 1 *	From {0}	Where {1} = '{2}'", dtResult.Rows(0)("Book_name"), "c_Num_Doc", If(FolioNumber, String.Empty).Replace("'", "''"))
                    dtResult.Clear()
                    dtResult = _SQLCmd.ExecuteDatable(Query.ToString)
                    If dtResult.Rows.Count > 0 Then
                        Result = True
                    End If
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Result
    End Function

    Function UniqueUUIDBMes(ByVal UUID As String, ByVal Fecha As Date) As Boolean
        Dim Query As StringBuilder
        Dim Result As Boolean = False
        Try
            Using _SQLCmd As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Query = New StringBuilder
                Query.AppendFormat("	Select top 1 *	From eBook.bookTpl	Where bookTpl.body_Fil = '{0}'		and bookTpl.Header_Col = '{1}'", Fecha.Year, Fecha.Month.ToString.PadLeft(2, "0"))
                Dim dtResult As DataTable = _SQLCmd.ExecuteDatable(Query.ToString)
                If dtResult.Rows.Count > 0 Then
                    Query.Clear()
                    Query.AppendFormat("Select top 1 *	From {0}	Where {1} = '{2}'", dtResult.Rows(0)("Book_name"), "c_UUID", If(UUID, String.Empty).Replace("'", "''"))
                    dtResult.Clear()
                    dtResult = _SQLCmd.ExecuteDatable(Query.ToString)
                    If dtResult.Rows.Count = 0 Then
                        Result = True
                    End If
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Result
    End Function

    Function ValidFolioSerie(ByVal FolioSerie As String) As DataTable
        Dim Query As StringBuilder
        Dim dts As DataTable = Nothing
        Try
            Using _SQLCmd As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Query = New StringBuilder
                Query.AppendFormat("Select * from eFacturak.CLS_Serie		where c_serie = '{0}'", If(FolioSerie, String.Empty).Replace("'", "''"))
                Dim dtResult As DataTable = _SQLCmd.ExecuteDatable(Query.ToString)
                If dtResult.Rows.Count > 0 Then
                    dts = dtResult
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return dts
    End Function

    Function UniqueUUIDSerie(ByVal UUID As String, ByVal TabEnc As String)
        Dim Query As StringBuilder
        Dim Result As Object = False
        Try
            Using _SQLCmd As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Query = New StringBuilder
                Query.AppendFormat("Select top 1 *	From {0}	Where {1} = '{2}'", TabEnc, "c_UUID", If(UUID, String.Empty).Replace("'", "''"))
                If _SQLCmd.ExecuteDatable(Query.ToString).Rows.Count = 0 Then
                    Result = True
                End If
            End Using
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Result
    End Function

    Public Function ValidarOC(ByVal OrdenCompra As String,
                           ByVal Book_Name As String) As Integer
        Dim Query As StringBuilder

        Try
            Query = New StringBuilder
            Dim HeaderTableName As String = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(Book_Name)
            Query.AppendFormat("Select top 1 *	From {0}	Where c_TxtBox_2 = '{1}'", HeaderTableName, If(OrdenCompra, String.Empty).Replace("'", "''"))
            Dim dtResult As DataTable = SqlHelper.ExecuteDatatable(Query.ToString, ConnectionString)
            If dtResult.Rows.Count > 0 Then
                Return 1
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function GetComprobantesEmitidosCliente(ByVal ReceptorRFC As String, ByVal BaseDatos As String) As DataTable
        Try
            Dim Maestra As New CLS_MAESTRA()
            Maestra.ConnectionString = ConnectionString
            Dim _Detallellamada As String = Maestra.GetHeaderTableName("Detalle_Llamada")
            Dim _DetalleEnc As String = Maestra.GetHeaderTableName("Detalle_Encabezado")

            Dim QueryMensual_Nc As String = New BusinessLayer.CLS_SerieBAL().GetSeriesNotasCreditoQueryPart()
            Dim _SerieNotasDeCredito As String = String.Format("Select C_UUID From ({0}) NotasCredito", QueryMensual_Nc)

            Dim _HLlamadaDeta As String = Maestra.GetHeaderTableName("Llamada_Detalle")
            Dim SerieValidas As String = String.Empty
            Dim _Encabezado As String = Maestra.GetHeaderTableName("Encabezado")

            If Not String.IsNullOrEmpty(_Encabezado) Then
                Dim UserSeries As New BusinessLayer.CLS_UserSerieBAL
                If UserSeries.GetUserSerie("9004").Count > 0 Then
                    SerieValidas = String.Format("and C_Serie_Id in( Select C_Serie_Id From {0} Where C_Login = '{1}' )", _Encabezado, If(gUsuario.Login, String.Empty).Replace("'", "''"))
                End If
            End If

            Dim Query As String = String.Format("Select Book_Id From eBook.bookTpl Where Book_name Like '{0}%'", "CFD")

            Dim dtLibros As DataTable = Me.ExecuteDatatable(Query, Nothing, Nothing)
            Dim _Query As String = String.Empty
            Dim TotalLibros As Integer = dtLibros.Rows.Count
            Dim _SeriesProcesadas As Integer = 1
            Dim _headerNamePrefix As String = Maestra.GetHeaderTableName("CFD")
            Dim _QueryFinalPart As String = String.Empty
            Dim _ServerTables As String = String.Empty
            Dim _Tabname As String

            'Procesar tablas
            For Each Row As DataRow In dtLibros.Rows
                _Tabname = Maestra.GetHeaderTableName(CInt(Row("Book_Id")))
                If String.IsNullOrEmpty(_QueryFinalPart) Then
                    _QueryFinalPart = String.Format("
Select * From {0}", _Tabname)
                    _ServerTables = String.Format("
Select top 1 * From {0}", _Tabname)
                Else
                    _ServerTables = String.Format("
Select top 1 * From ({0}
Union All
Select * From {1}) Libros", _QueryFinalPart, _Tabname)
                    _QueryFinalPart = String.Format("{0}
Union All
Select * From {1}", _QueryFinalPart, _Tabname)
                End If
            Next

            Dim dtValidacion As DataTable
            Dim _Condition As String
            If Not String.IsNullOrEmpty(_ServerTables) Then
                dtValidacion = SqlHelper.ExecuteDatatable(_ServerTables, ConnectionString)
                If dtValidacion Is Nothing OrElse dtValidacion.Rows.Count <= 0 Then
                    Return Nothing
                End If
            End If

            _Query = "With Libros As (" & _QueryFinalPart & ")
Select CLS_FACTURA_TEMP.[RECEPTOR-SENDER.SENDERRFC], "
            _Condition = " And C_Cancelado = 'False'"

            For Each Row As DataRow In dtLibros.Rows
                _Tabname = Maestra.GetHeaderTableName(CInt(Row("Book_Id")))
                If String.Compare(_Tabname, _headerNamePrefix, True) <> 0 Then
                    If _Tabname = _headerNamePrefix Then
                        _Query &= String.Format("
        (Select Count(*) From {0} Where {0}.C_UUID <> '' {1} {2})", _Tabname, _Condition, SerieValidas)
                    Else
                        _Query &= String.Format("
        " & IIf(_SeriesProcesadas = 1, String.Empty, ",") &
                            "(Select Sum(CONVERT(decimal(16,2),{0}.C_Total))" &
                            " From {0}" &
                            " Left Join {1} on {1}.Header_Id = {0}.Header_Id" &
                            " Left Join {2} on {2}.Header_Id = {0}.Header_Id" &
                            " Where {0}.C_UUID <> ''" &
                            " And {0}.C_Cancelado = 'False'" &
                            " And {0}.C_UUID In (Select C_UUID From " & BaseDatos &
                            ".eFacturak.CLS_FACTURA_TEMP) And {0}.C_UUID Not In (" & _SerieNotasDeCredito &
                            ")" &
                            " And {0}.C_ReceptorRFC = '" & If(ReceptorRFC, String.Empty).Replace("'", "''") &
                            "'" &
                            " {3}" &
                            " And {0}.C_ReceptorRFC = CLS_FACTURA_TEMP.[RECEPTOR-SENDER.SENDERRFC]" &
                            ")" &
                            " As [{0}]", _Tabname, _DetalleEnc, _Detallellamada, SerieValidas)
                    End If
                    _SeriesProcesadas += 1
                End If
            Next

            _Query &= "
From eFacturak.CLS_FACTURA_TEMP
Where eFacturak.CLS_FACTURA_TEMP.C_UUID <> ''"
            _Query &= "
Group By CLS_FACTURA_TEMP.[RECEPTOR-SENDER.SENDERRFC] Order By 1 Asc"

            Return Me.ExecuteDatatable(_Query, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
