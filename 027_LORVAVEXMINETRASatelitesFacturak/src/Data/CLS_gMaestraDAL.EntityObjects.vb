' Reads invoice master records from a database table and turns them into CLS_gMaestraInfo
' entities. Each query method first asks CLS_MAESTRA or Functions for the header table name and
' stores it in _tableName. It then builds a SELECT statement against that table and runs it
' through SqlHelper.ExecuteDatatable. The resulting rows go to a row-mapping overload. When no
' table name resolves, or the query returns no rows, the methods return Nothing rather than an
' empty list. Every exception is rethrown as a plain Exception that carries only the original
' message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Logic
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CFDLIB
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Compatibilidad

Namespace Data
    Partial Public Class CLS_gMaestraDAL
        ''' <summary>
        ''' Overwritten by every query method with the table name it resolves, so it only holds the
        ''' table used by the most recent call.
        ''' </summary>
        Private _tableName As String
        ''' <summary>
        ''' Handed to CLS_MAESTRA for table-name lookups. The SQL itself runs on ConnectionString,
        ''' or on the caller's conn in the two-argument UUID lookup.
        ''' </summary>
        Private _conn As String
        Private _BookID As Integer


        ''' <summary>
        ''' Copies one DataRow into a new entity. The column for each property comes from the
        ''' matching member of fieldName. A DBNull column is skipped, so that property keeps the
        ''' value a new CLS_gMaestraInfo starts with. Columns not guarded by Columns.Contains must
        ''' exist in Row.Table, or the indexer throws. Row values are assigned as returned, so each
        ''' column's type must convert to its property's type.
        ''' </summary>
        Public Function GetEntityObjects2(ByVal Row As DataRow, ByVal fieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Try
                Dim Entity As New CLS_gMaestraInfo
                With Entity
                    If Not IsDBNull(Row(fieldName.FechaTimbrado)) Then .FechaTimbrado = Row(fieldName.FechaTimbrado)
                    If Not IsDBNull(Row(fieldName.Folio)) Then .Folio = Row(fieldName.Folio)
                    If Not IsDBNull(Row(fieldName.ID)) Then .ID = Row(fieldName.ID)
                    If Not IsDBNull(Row(fieldName.Iva)) Then .Iva = Row(fieldName.Iva)
                    If Not IsDBNull(Row(fieldName.Origen)) Then .Origen = Row(fieldName.Origen)
                    If Not IsDBNull(Row(fieldName.RazonSocialEmisor)) Then .RazonSocialEmisor = Row(fieldName.RazonSocialEmisor)
                    If Not IsDBNull(Row(fieldName.RazonSocialReceptor)) Then .RazonSocialReceptor = Row(fieldName.RazonSocialReceptor)
                    If Not IsDBNull(Row(fieldName.RFCEmisor)) Then .RFCEmisor = Row(fieldName.RFCEmisor)
                    If Not IsDBNull(Row(fieldName.RFCReceptor)) Then .RFCReceptor = Row(fieldName.RFCReceptor)
                    If Not IsDBNull(Row(fieldName.Serie)) Then .Serie = Row(fieldName.Serie)
                    If Not IsDBNull(Row(fieldName.Subtotal)) Then .Subtotal = Row(fieldName.Subtotal)
                    If Not IsDBNull(Row(fieldName.Total)) Then .Total = Row(fieldName.Total)
                    If Not IsDBNull(Row(fieldName.uuid)) Then .uuid = Row(fieldName.uuid)
                    ' XML is optional: result sets that leave out that column still map, and the
                    ' entity's XML stays unset.
                    If Row.Table.Columns.Contains(fieldName.XML) Then
                        If Not IsDBNull(Row(fieldName.XML)) Then .XML = Row(fieldName.XML)
                    End If
                    If Not IsDBNull(Row(fieldName.IdPDF)) Then .IdPDF = Row(fieldName.IdPDF)
                    If Not IsDBNull(Row(fieldName.TipoComprobante)) Then .TipoComprobante = Row(fieldName.TipoComprobante)
                    If Not IsDBNull(Row(fieldName.AgrupacionId)) Then .AgrupacionId = Row(fieldName.AgrupacionId)
                    If Not IsDBNull(Row(fieldName.Año)) Then .Año = Row(fieldName.Año)
                    If Not IsDBNull(Row(fieldName.Mes)) Then .Mes = Row(fieldName.Mes)
                    If Not IsDBNull(Row(fieldName.Cancelado)) Then .Cancelado = Row(fieldName.Cancelado)
                    If Not IsDBNull(Row(fieldName.Moneda)) Then .Moneda = Row(fieldName.Moneda)
                    If Not IsDBNull(Row(fieldName.TipoDeCambio)) Then .TipoDeCambio = Row(fieldName.TipoDeCambio)
                    If Not IsDBNull(Row(fieldName.Informacion)) Then .Informacion = Row(fieldName.Informacion)
                    If Not IsDBNull(Row(fieldName.IsValid)) Then .IsValid = Row(fieldName.IsValid)
                    If Not IsDBNull(Row(fieldName.ClaveNomina)) Then .ClaveNomina = Row(fieldName.ClaveNomina)
                    If Not IsDBNull(Row(fieldName.TipoNomina)) Then .TipoNomina = Row(fieldName.TipoNomina)
                    If Not IsDBNull(Row(fieldName.PeriodicidadPago)) Then .PeriodicidadPago = Row(fieldName.PeriodicidadPago)
                    If Not IsDBNull(Row(fieldName.FechaPago)) Then .FechaPago = Row(fieldName.FechaPago)
                    If Not IsDBNull(Row(fieldName.PolizaGenerada)) Then .PolizaGenerada = Row(fieldName.PolizaGenerada)
                    If Not IsDBNull(Row(fieldName.FechaGeneracionPoliza)) Then .FechaGeneracionPoliza = Row(fieldName.FechaGeneracionPoliza)
                    If Not IsDBNull(Row(fieldName.FechaFacturacion)) Then .FechaFacturacion = Row(fieldName.FechaFacturacion)
                    If Not IsDBNull(Row(fieldName.CanceladoContabilizado)) Then .CanceladoContabilizado = Row(fieldName.CanceladoContabilizado)
                    If Not IsDBNull(Row(fieldName.ISHPorcentaje)) Then .ISHPorcentaje = Row(fieldName.ISHPorcentaje)
                    If Not IsDBNull(Row(fieldName.ISHImporte)) Then .ISHImporte = Row(fieldName.ISHImporte)
                    If Not IsDBNull(Row(fieldName.VersionCFDI)) Then .VersionCFDI = Row(fieldName.VersionCFDI)
                    If Not IsDBNull(Row(fieldName.FormaDePago)) Then .FormaDePago = Row(fieldName.FormaDePago)
                    If Not IsDBNull(Row(fieldName.MetodoDePago)) Then .MetodoDePago = Row(fieldName.MetodoDePago)
                    ' LugarExpedicion and the five Observaciones columns use the same
                    ' optional-column check. AndAlso stops the row from being read when the column
                    ' is absent.
                    If Row.Table.Columns.Contains(fieldName.LugarExpedicion) AndAlso Not IsDBNull(Row(fieldName.LugarExpedicion)) Then .LugarExpedicion = Row(fieldName.LugarExpedicion)
                    If Row.Table.Columns.Contains(fieldName.Observaciones1) AndAlso Not IsDBNull(Row(fieldName.Observaciones1)) Then .Observaciones1 = Row(fieldName.Observaciones1)
                    If Row.Table.Columns.Contains(fieldName.Observaciones2) AndAlso Not IsDBNull(Row(fieldName.Observaciones2)) Then .Observaciones2 = Row(fieldName.Observaciones2)
                    If Row.Table.Columns.Contains(fieldName.Observaciones3) AndAlso Not IsDBNull(Row(fieldName.Observaciones3)) Then .Observaciones3 = Row(fieldName.Observaciones3)
                    If Row.Table.Columns.Contains(fieldName.Observaciones4) AndAlso Not IsDBNull(Row(fieldName.Observaciones4)) Then .Observaciones4 = Row(fieldName.Observaciones4)
                    If Row.Table.Columns.Contains(fieldName.Observaciones5) AndAlso Not IsDBNull(Row(fieldName.Observaciones5)) Then .Observaciones5 = Row(fieldName.Observaciones5)

                End With
                Return Entity
            Catch ex As Exception
                ' The new exception keeps the message but drops the original type and stack trace.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Looks up one record by its numeric ID in the table resolved for the literal "Maestra".
        ''' Id is an Integer, so formatting it straight into the WHERE clause can only produce a
        ''' number. Only the first returned row is mapped. Nothing is returned when the table name
        ''' is empty or no row matches.
        ''' </summary>
        Public Overridable Function GetEntityObjects(ByVal Id As Integer) As CLS_gMaestraInfo
            Try
                Dim Entity As New CLS_gMaestraInfo
                Dim objCLS_gMaestra As New CLS_MAESTRA
                objCLS_gMaestra.ConnectionString = _conn
                _tableName = objCLS_gMaestra.GetHeaderTableName("Maestra")
                If Not String.IsNullOrEmpty(_tableName) Then
                    Dim Query As String = String.Format("SELECT * FROM  {0}  WHERE ID = {1}", _tableName, Id)
                    Dim DtTable As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString, 0)
                    If DtTable IsNot Nothing Then
                        If DtTable.Rows.Count > 0 Then
                            Return GetEntityObjects(DtTable.Rows(0))
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns every record whose Origen column equals one of the known origin values, reading
        ''' from the "Maestra" table.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Origen As String) As List(Of CLS_gMaestraInfo)
            Try
                Dim _origen As String = String.Empty
                Dim Entity As List(Of CLS_gMaestraInfo) = Nothing
                Dim ObjCLS_gMaestra As New CLS_MAESTRA
                ObjCLS_gMaestra.ConnectionString = _conn
                _tableName = ObjCLS_gMaestra.GetHeaderTableName("Maestra")
                If Not String.IsNullOrEmpty(_tableName) Then
                    ' Only the three listed literals are copied into _origen, so caller text never
                    ' reaches the SQL. Any other value, such as "Emitidas", leaves _origen empty.
                    ' The query then becomes WHERE Origen = '' and returns only rows with an empty
                    ' Origen.
                    Select Case Origen
                        Case "Emitida"
                            _origen = "Emitida"
                        Case "Recibida"
                            _origen = "Recibida"
                        Case "Nomina"
                            _origen = "Nomina"
                    End Select
                    Dim Query = String.Format("SELECT * FROM  {0}  WHERE {1} = '{2}'", _tableName, "Origen", _origen)
                    Dim DtTable = SqlHelper.ExecuteDatatable(Query, ConnectionString, 0)
                    ' A result with no rows ends in Return Nothing below, not an empty list, so
                    ' callers must check for Nothing.
                    If DtTable IsNot Nothing AndAlso DtTable.Rows.Count > 0 Then
                        Entity = New List(Of CLS_gMaestraInfo)
                        For Each DtRow As DataRow In DtTable.Rows
                            Entity.Add(GetEntityObjects(DtRow))
                        Next
                        Return Entity
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same origin filter as the overload above. Here the table comes from BookName instead of
        ''' "Maestra", and the filter column is named by FieldName.Origen. Each row is mapped with
        ''' the overload that takes the same FieldName set, so column names stay consistent between
        ''' the WHERE clause and the mapping.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Origen As String, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Try
                Dim _origen As String = String.Empty
                Dim Entity As List(Of CLS_gMaestraInfo) = Nothing
                Dim ObjCLS_gMaestra As New CLS_MAESTRA
                ObjCLS_gMaestra.ConnectionString = _conn
                _tableName = ObjCLS_gMaestra.GetHeaderTableName(Me.BookName)
                If Not String.IsNullOrEmpty(_tableName) Then
                    ' Same mapping: unknown origins become an empty string, which filters for rows
                    ' whose origin column is ''.
                    Select Case Origen
                        Case "Emitida"
                            _origen = "Emitida"
                        Case "Recibida"
                            _origen = "Recibida"
                        Case "Nomina"
                            _origen = "Nomina"
                    End Select
                    Dim Query = String.Format("SELECT * FROM  {0}  WHERE {1} = '{2}'", _tableName, FieldName.Origen, _origen)
                    Dim DtTable = SqlHelper.ExecuteDatatable(Query, ConnectionString, 0)
                    If DtTable IsNot Nothing AndAlso DtTable.Rows.Count > 0 Then
                        Entity = New List(Of CLS_gMaestraInfo)
                        For Each DtRow As DataRow In DtTable.Rows
                            Entity.Add(GetEntityObjects(DtRow, FieldName))
                        Next
                        Return Entity
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Loads every record from the BookName table, highest ID first. For example, IDs 3, 7 and
        ''' 5 come back as 7, 5, 3.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of CLS_gMaestraInfo)
            Try
                Dim objCLS_gMaestra As New CLS_MAESTRA
                objCLS_gMaestra.ConnectionString = _conn
                _tableName = objCLS_gMaestra.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(_tableName) Then
                    Dim ProductosStatement = String.Format("SELECT * FROM  {0} ORDER BY ID DESC", _tableName)
                    ' This call passes no third argument, unlike the other queries in this class.
                    Dim DtTable = SqlHelper.ExecuteDatatable(ProductosStatement, ConnectionString)
                    If DtTable IsNot Nothing Then
                        If DtTable.Rows.Count > 0 Then
                            Dim ListEntity As New List(Of CLS_gMaestraInfo)
                            For Each DtRow As DataRow In DtTable.Rows
                                ListEntity.Add(GetEntityObjects(DtRow))
                            Next
                            Return ListEntity
                        End If
                    End If
                End If
                ' Reached when the table name is empty, the query returns no table, or the table
                ' has no rows.
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Finds a record by UUID in the BookName table, using ConnectionString for the query.
        ''' </summary>
        Public Function GetEntityObjectsByUUID(ByVal UUID As String) As CLS_gMaestraInfo
            Try
                Dim objCLS_gMaestra As New CLS_MAESTRA
                objCLS_gMaestra.ConnectionString = _conn
                _tableName = objCLS_gMaestra.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(_tableName) Then
                    ' A Nothing UUID becomes an empty string. Single quotes are doubled so the
                    ' value stays inside the SQL literal: ab'c is sent as 'ab''c'. If several rows
                    ' share the UUID, only the first is mapped.
                    Dim DtTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} = '{2}'", _tableName, "UUID", If(UUID, String.Empty).Replace("'", "''")), ConnectionString, 0)
                    If DtTable IsNot Nothing Then
                        If DtTable.Rows.Count > 0 Then
                            Return GetEntityObjects(DtTable.Rows(0))
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' UUID lookup against a caller-supplied connection. Both the table-name lookup, through
        ''' Functions.GetHeaderTableName, and the query use conn rather than _conn or
        ''' ConnectionString. Derived classes can override this behaviour.
        ''' </summary>
        Public Overridable Function GetEntityObjectsByUUID(ByVal UUID As String, ByVal conn As String) As CLS_gMaestraInfo
            Try
                Dim objCLS_gMaestra As New CLS_MAESTRA
                objCLS_gMaestra.ConnectionString = _conn

                _tableName = Functions.GetHeaderTableName(BookName, conn)

                If Not String.IsNullOrEmpty(_tableName) Then
                    ' Quotes are escaped the same way as in the single-argument overload, and only
                    ' the first matching row is returned.
                    Dim DtTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM  {0}  WHERE {1} = '{2}'", _tableName, "UUID", If(UUID, String.Empty).Replace("'", "''")), conn, 0)
                    If DtTable IsNot Nothing Then
                        If DtTable.Rows.Count > 0 Then
                            Return GetEntityObjects(DtTable.Rows(0))
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            ' Returns Nothing when no table name resolves or no row has this UUID.
            Return Nothing
        End Function
    End Class
End Namespace
