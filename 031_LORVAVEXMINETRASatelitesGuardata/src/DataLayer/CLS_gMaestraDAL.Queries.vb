Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
    ''' <summary>
    ''' Members of the master book's data layer that its callers (CLS_gMaestraBAL, the XML imports,
    ''' AuditaNET's forms) use and that no copy of the class holds, written from those calls. Every
    ''' value reaches the database as a parameter; only table and column names, which come from the
    ''' book catalogue and FieldNames, are put into the text.
    ''' </summary>
    Partial Public Class CLS_gMaestraDAL

        Private Const AllOrigins As String = "Clientes,Proveedores,Recibos de Nómina"

#Region "Helpers"

        ''' <summary>The header table of a book of this database; empty when the book is not there.</summary>
        Protected Function TableOf(Book As String) As String
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(Book)
        End Function

        Private Shared Sub AddParameters(Command As SqlCommand, Parameters As Object())
            For i As Integer = 0 To Parameters.Length - 1
                Command.Parameters.AddWithValue("@p" & i.ToString(), If(Parameters(i), DBNull.Value))
            Next
        End Sub

        ''' <summary>Rows of a query whose values are @p0, @p1...</summary>
        Protected Function QueryTable(Sql As String, ParamArray Parameters As Object()) As DataTable
            Using connection As New SqlConnection(ConnectionString), command As New SqlCommand(Sql, connection) With {.CommandTimeout = 900}
                AddParameters(command, Parameters)
                Dim table As New DataTable()
                Using adapter As New SqlDataAdapter(command)
                    adapter.Fill(table)
                End Using
                Return table
            End Using
        End Function

        ''' <summary>Runs a statement whose values are @p0, @p1...; returns the rows it touched.</summary>
        Protected Function ExecuteStatement(Sql As String, ParamArray Parameters As Object()) As Integer
            Using connection As New SqlConnection(ConnectionString), command As New SqlCommand(Sql, connection) With {.CommandTimeout = 900}
                AddParameters(command, Parameters)
                connection.Open()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Private Shared Function ExecuteStatement(Transaction As SqlTransaction, Sql As String, ParamArray Parameters As Object()) As Integer
            Using command As New SqlCommand(Sql, Transaction.Connection, Transaction) With {.CommandTimeout = 900}
                AddParameters(command, Parameters)
                Return command.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>The values of a list written as 'a','b' or a,b: trimmed, unquoted, blanks left out.</summary>
        Protected Shared Function SplitList(Values As String) As List(Of String)
            Dim result As New List(Of String)
            If String.IsNullOrEmpty(Values) Then Return result
            For Each value As String In Values.Split(","c)
                Dim v As String = value.Trim().Trim("'"c).Replace("''", "'")
                If v.Length > 0 Then result.Add(v)
            Next
            Return result
        End Function

        ''' <summary>"@pN, @pN+1, ..." for the values, added to Parameters.</summary>
        Protected Shared Function InList(Values As IEnumerable(Of String), Parameters As List(Of Object)) As String
            Dim names As New List(Of String)
            For Each v As String In Values
                names.Add("@p" & Parameters.Count.ToString())
                Parameters.Add(v)
            Next
            If names.Count = 0 Then Return "NULL"
            Return String.Join(", ", names)
        End Function

        ''' <summary>A column name the caller chose, accepted only when it is one of the book's field names.</summary>
        Private Function CheckedColumn(Column As String, FieldName As CLS_gMaestraInfo.FieldNames) As String
            Dim known = GetType(CLS_gMaestraInfo.FieldNames).GetProperties().Select(Function(p) CStr(p.GetValue(FieldName)))
            If Column Is Nothing OrElse Not known.Contains(Column, StringComparer.OrdinalIgnoreCase) Then
                Throw New ArgumentException(String.Format("El campo de fecha {0} no es un campo de la tabla maestra.", Column), NameOf(Column))
            End If
            Return Column
        End Function

#End Region

#Region "Status"

        ''' <summary>
        ''' The UUIDs of the list (written as 'a','b') that the book holds, with their cancelled flag as
        ''' "1" or "0" (columns UUID and Cancelado, in that order).
        ''' </summary>
        Public Overridable Function GetListaUUIDGStatus(ListaUUIDs As String) As DataTable
            Dim table As String = TableOf(BookName)
            Dim result As New DataTable()
            result.Columns.Add("UUID", GetType(String))
            result.Columns.Add("Cancelado", GetType(String))
            If String.IsNullOrEmpty(table) Then Return result
            Dim uuids As List(Of String) = SplitList(ListaUUIDs)
            ' In groups of 1,000, under SQL Server's 2,100 parameters of a command.
            For start As Integer = 0 To uuids.Count - 1 Step 1000
                Dim parameters As New List(Of Object)
                Dim sql As String = String.Format("SELECT [{1}] AS UUID, CASE WHEN CAST([{2}] AS NVARCHAR(10)) IN ('1', 'True', 'true') THEN '1' ELSE '0' END AS Cancelado FROM [{0}] WHERE NUM_DOC > 0 AND [{1}] IN ({3})",
                                                  table, FieldName.uuid, FieldName.Cancelado, InList(uuids.Skip(start).Take(1000), parameters))
                For Each row As DataRow In QueryTable(sql, parameters.ToArray()).Rows
                    result.Rows.Add(row(0), row(1))
                Next
            Next
            Return result
        End Function

        ''' <summary>Whether the invoice with this UUID is marked cancelled (False when the book does not hold it).</summary>
        Public Overridable Function GetComprobanteStatus(UUID As String) As Boolean
            Dim status As DataTable = GetListaUUIDGStatus("'" & If(UUID, String.Empty).Replace("'", "''") & "'")
            Return status.Rows.Count > 0 AndAlso CStr(status.Rows(0)(1)) = "1"
        End Function

        ''' <summary>Marks one record cancelled or not.</summary>
        Public Overridable Sub UpdateStatus(gMaestraId As Integer, Estatus As Boolean)
            Dim table As String = TableOf(BookName)
            If String.IsNullOrEmpty(table) Then Return
            ExecuteStatement(String.Format("UPDATE [{0}] SET [{1}] = @p0 WHERE NUM_DOC = @p1", table, FieldName.Cancelado), If(Estatus, 1, 0), gMaestraId)
        End Sub

        ''' <summary>Stores the SAT status of a record and the date it was last checked (the first check's date too, when it has none).</summary>
        Public Overridable Sub UpdateStatus(gMaestraInfo As CLS_gMaestraInfo)
            If gMaestraInfo Is Nothing Then Return
            Dim table As String = TableOf(BookName)
            If String.IsNullOrEmpty(table) Then Return
            ExecuteStatement(String.Format("UPDATE [{0}] SET [{1}] = @p0, [{2}] = @p1, [{3}] = COALESCE(NULLIF([{3}], ''), @p1) WHERE NUM_DOC = @p2",
                                           table, FieldName.EstatusSAT, FieldName.FechaUltSAT, FieldName.FechaIniSAT),
                             gMaestraInfo.EstatusSAT, gMaestraInfo.FechaUltSAT, gMaestraInfo.ID)
        End Sub

        ''' <summary>Marks cancelled the records of the UUIDs of the list (written as 'a','b').</summary>
        Public Overridable Sub UpdateStatus_UUIDs(UUIDs As String)
            Dim table As String = TableOf(BookName)
            Dim values As List(Of String) = SplitList(UUIDs)
            If String.IsNullOrEmpty(table) OrElse values.Count = 0 Then Return
            For start As Integer = 0 To values.Count - 1 Step 1000
                Dim parameters As New List(Of Object)
                Dim sql As String = String.Format("UPDATE [{0}] SET [{1}] = 1, [{2}] = GETDATE() WHERE NUM_DOC > 0 AND [{3}] IN ({4})",
                                                  table, FieldName.Cancelado, FieldName.FechaCambioEstatus, FieldName.uuid, InList(values.Skip(start).Take(1000), parameters))
                ExecuteStatement(sql, parameters.ToArray())
            Next
        End Sub

        ''' <summary>Marks one record cancelled or not, with the date of the cancellation.</summary>
        Public Overridable Sub UpdateStatusAndFhaCancel(gMaestraId As Integer, Estatus As Boolean, FechaCancelacion As DateTime)
            Dim table As String = TableOf(BookName)
            If String.IsNullOrEmpty(table) Then Return
            ExecuteStatement(String.Format("UPDATE [{0}] SET [{1}] = @p0, [{2}] = @p1 WHERE NUM_DOC = @p2", table, FieldName.Cancelado, FieldName.FechaCancelacion),
                             If(Estatus, 1, 0), FechaCancelacion, gMaestraId)
        End Sub

#End Region

#Region "Groupings"

        ''' <summary>Moves the records of one grouping to another, in the caller's transaction; returns how many moved.</summary>
        Public Overridable Function UpdateIdAgrupaciones(Book As String, NewIdAgrupacion As Integer, OldIdAgrupacion As Integer, Transaction As CLS_SqlCommandWithTransaction) As Integer
            Dim table As String = TableOf(Book)
            If String.IsNullOrEmpty(table) Then Return 0
            Dim sql As String = String.Format("UPDATE [{0}] SET [{1}] = @p0 WHERE [{1}] = @p1", table, FieldName.AgrupacionId)
            If Transaction Is Nothing Then Return ExecuteStatement(sql, NewIdAgrupacion, OldIdAgrupacion)
            Return ExecuteStatement(Transaction.Transaction, sql, NewIdAgrupacion, OldIdAgrupacion)
        End Function

        ''' <summary>Whether any record still belongs to the grouping.</summary>
        Public Overridable Function ExistenFacturas(IdAgrupacion As Integer) As Boolean
            Dim table As String = TableOf(BookName)
            If String.IsNullOrEmpty(table) Then Return False
            Return QueryTable(String.Format("SELECT COUNT(*) FROM [{0}] WHERE NUM_DOC > 0 AND [{1}] = @p0", table, FieldName.AgrupacionId), IdAgrupacion).Rows(0)(0) > 0
        End Function

        ''' <summary>Takes the records of a deleted grouping out of it (grouping 0); returns how many as text.</summary>
        Public Overridable Function resetAgrupacionByIdAgrupacion(IdAgrupacion As Integer) As String
            Dim table As String = TableOf(BookName)
            If String.IsNullOrEmpty(table) Then Return "0"
            Return ExecuteStatement(String.Format("UPDATE [{0}] SET [{1}] = 0 WHERE [{1}] = @p0", table, FieldName.AgrupacionId), IdAgrupacion).ToString()
        End Function

#End Region

#Region "Queries"

        ''' <summary>
        ''' The records stamped between two dates (inclusive, whole days) of the origins of the list
        ''' (written as 'a','b'; all three when empty), cancelled ones only when asked.
        ''' </summary>
        Public Overridable Function GetRangofechas(FechaInicial As String, FechaFinal As String, MostrarCancelados As Boolean, Origen As String) As DataTable
            Dim table As String = TableOf(BookName)
            If String.IsNullOrEmpty(table) Then Return New DataTable()
            Dim fromDate, toDate As Date
            If Not Date.TryParse(FechaInicial, fromDate) Then Throw New ArgumentException("La fecha no tiene un formato válido.", NameOf(FechaInicial))
            If Not Date.TryParse(FechaFinal, toDate) Then Throw New ArgumentException("La fecha no tiene un formato válido.", NameOf(FechaFinal))
            Dim origins As List(Of String) = SplitList(If(String.IsNullOrWhiteSpace(Origen), AllOrigins, Origen))
            Dim parameters As New List(Of Object) From {fromDate.Date, toDate.Date.AddDays(1)}
            Dim sql As New StringBuilder()
            sql.AppendFormat("SELECT * FROM [{0}] WHERE NUM_DOC > 0 AND [{1}] >= @p0 AND [{1}] < @p1", table, FieldName.FechaTimbrado)
            sql.AppendFormat(" AND [{0}] IN ({1})", FieldName.Origen, InList(origins, parameters))
            If Not MostrarCancelados Then sql.AppendFormat(" AND ISNULL(CAST([{0}] AS NVARCHAR(10)), '0') NOT IN ('1', 'True', 'true')", FieldName.Cancelado)
            sql.AppendFormat(" ORDER BY [{0}]", FieldName.FechaTimbrado)
            Return QueryTable(sql.ToString(), parameters.ToArray())
        End Function

        ''' <summary>
        ''' The records of a month with their taxes, for the export: 0 the records alone, 1 with their
        ''' taxes summed, 2 with each tax.
        ''' </summary>
        Public Overridable Function GetComprobantesByMesAñoAndImpuestos(Mes As String, Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames, TipoImpuesto As Integer, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Select Case TipoImpuesto
                Case 1
                    Return GetFacturasAndImpuestosbyMesAñoSum(Mes, Anio, Origen)
                Case 2
                    Return GetFacturasAndImpuestosbyMesAño(Mes, Anio, Origen)
                Case Else
                    Return GetEntityObjectsbyMesAño2dt(Mes, Anio, False, FieldName, Origen)
            End Select
        End Function

        ''' <summary>The records of a month of the origins given, as MISATIX lists them (the user's series and branches apply).</summary>
        Public Overridable Function GetEntityObjectsbyMesAño_MISATIX(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = AllOrigins) As List(Of CLS_gMaestraInfo)
            Return GetEntityObjectsbyMesAño2(Mes, Anio, IncludeXML, FieldName, Origen)
        End Function

        ''' <summary>
        ''' The records whose date field (CampoFecha, one of the book's fields) falls between two dates,
        ''' of the origins given and, when the list has any, of the groupings given.
        ''' </summary>
        Public Overridable Function GetEntityObjectsbyMesAño_BRADEVIK(CampoFecha As String, fechainicial As String, fechafinal As String, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, AgrupacionIdList As List(Of Integer), Optional Origen As String = AllOrigins) As List(Of CLS_gMaestraInfo)
            Return ByDateRange(CampoFecha, fechainicial, fechafinal, IncludeXML, FieldName, AgrupacionIdList, Origen, Nothing)
        End Function

        ''' <summary>As GetEntityObjectsbyMesAño_BRADEVIK, the records that have invoice lines (detail).</summary>
        Public Overridable Function GetEntityObjectsbyMesAño_Detalle_BRADEVIK(CampoFecha As String, fechainicial As String, fechafinal As String, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, AgrupacionIdList As List(Of Integer), Optional Origen As String = AllOrigins) As List(Of CLS_gMaestraInfo)
            Return GetEntityObjectsbyMesAño_Detalle_BRADEVIK(False, CampoFecha, fechainicial, fechafinal, IncludeXML, FieldName, AgrupacionIdList, Origen)
        End Function

        ''' <summary>As above; IsRecibo keeps the payroll receipts only.</summary>
        Public Overridable Function GetEntityObjectsbyMesAño_Detalle_BRADEVIK(IsRecibo As Boolean, CampoFecha As String, fechainicial As String, fechafinal As String, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, AgrupacionIdList As List(Of Integer), Optional Origen As String = AllOrigins) As List(Of CLS_gMaestraInfo)
            Dim comprobantes As String = TableOf(Facturak.Data.CLS_gComprobanteDAL.m_BookName)
            Dim detalle As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetDetailTableName(Facturak.Data.CLS_gComprobanteDAL.m_BookName)
            If String.IsNullOrEmpty(comprobantes) OrElse String.IsNullOrEmpty(detalle) Then Return New List(Of CLS_gMaestraInfo)
            Dim condition As String = String.Format("EXISTS (SELECT 1 FROM [{0}] C INNER JOIN [{1}] D ON D.NUM_DOC = C.NUM_DOC WHERE C.IdgMaestra = M.NUM_DOC)", comprobantes, detalle)
            If IsRecibo Then Origen = "Recibos de Nómina"
            Return ByDateRange(CampoFecha, fechainicial, fechafinal, IncludeXML, FieldName, AgrupacionIdList, Origen, condition)
        End Function

        Private Function ByDateRange(CampoFecha As String, FechaInicial As String, FechaFinal As String, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames,
                                     AgrupacionIdList As List(Of Integer), Origen As String, Condition As String) As List(Of CLS_gMaestraInfo)
            Dim table As String = TableOf(BookName)
            If String.IsNullOrEmpty(table) Then Return New List(Of CLS_gMaestraInfo)
            Dim column As String = CheckedColumn(CampoFecha, FieldName)
            Dim fromDate, toDate As Date
            If Not Date.TryParse(FechaInicial, fromDate) Then Throw New ArgumentException("La fecha no tiene un formato válido.", NameOf(FechaInicial))
            If Not Date.TryParse(FechaFinal, toDate) Then Throw New ArgumentException("La fecha no tiene un formato válido.", NameOf(FechaFinal))
            Dim parameters As New List(Of Object) From {fromDate.Date, toDate.Date.AddDays(1)}
            Dim sql As New StringBuilder()
            sql.AppendFormat("SELECT M.* FROM [{0}] M WHERE M.NUM_DOC > 0 AND M.[{1}] >= @p0 AND M.[{1}] < @p1", table, column)
            sql.AppendFormat(" AND M.[{0}] IN ({1})", FieldName.Origen, InList(SplitList(If(String.IsNullOrWhiteSpace(Origen), AllOrigins, Origen)), parameters))
            If AgrupacionIdList IsNot Nothing AndAlso AgrupacionIdList.Count > 0 Then
                sql.AppendFormat(" AND M.[{0}] IN ({1})", FieldName.AgrupacionId, InList(AgrupacionIdList.Select(Function(i) i.ToString()), parameters))
            End If
            If Condition IsNot Nothing Then sql.Append(" AND ").Append(Condition)
            Dim result As New List(Of CLS_gMaestraInfo)
            For Each row As DataRow In QueryTable(sql.ToString(), parameters.ToArray()).Rows
                Dim info As CLS_gMaestraInfo = GetEntityObjects(row, FieldName)
                If Not IncludeXML AndAlso info IsNot Nothing Then info.XML = Nothing
                result.Add(info)
            Next
            Return result
        End Function

#End Region

#Region "Pre-invoices (gMaestraOperacion)"

        ''' <summary>The pre-invoices' book: the master book's columns under BookNameOperacion.</summary>
        Private Class PreFacturasDAL
            Inherits CLS_gMaestraDAL
            Private ReadOnly m_Book As String
            Public Sub New(Book As String, Connection As String)
                m_Book = Book
                If Not String.IsNullOrEmpty(Connection) Then ConnectionString = Connection
            End Sub
            Public Overrides ReadOnly Property BookName As String
                Get
                    Return m_Book
                End Get
            End Property
        End Class

        Private Function PreFacturas() As PreFacturasDAL
            Return New PreFacturasDAL(BookNameOperacion, ConnectionString)
        End Function

        ''' <summary>The pre-invoice with this UUID; Nothing when there is none.</summary>
        Public Overridable Function GetEntityObjectsByUUIDPreFactura(UUID As String) As CLS_gMaestraInfo
            Dim dal As PreFacturasDAL = PreFacturas()
            Dim table As String = dal.TableOf(dal.BookName)
            If String.IsNullOrEmpty(table) Then Return Nothing
            Dim rows As DataTable = dal.QueryTable(String.Format("SELECT * FROM [{0}] WHERE NUM_DOC > 0 AND [{1}] = @p0", table, FieldName.uuid), If(UUID, String.Empty))
            If rows.Rows.Count = 0 Then Return Nothing
            Return dal.GetEntityObjects(rows.Rows(0), FieldName)
        End Function

        ''' <summary>Adds a pre-invoice; returns its Id.</summary>
        Public Overridable Function InsertPreFacturas(gMaestraInfo As CLS_gMaestraInfo) As Integer
            Return PreFacturas().Insert(gMaestraInfo)
        End Function

        ''' <summary>Rewrites a pre-invoice.</summary>
        Public Overridable Function UpdatePreFacturas(gMaestraInfo As CLS_gMaestraInfo) As Integer
            Return PreFacturas().Update(gMaestraInfo)
        End Function

        ''' <summary>
        ''' The script of the operations (pre-invoices) report: the pre-invoices of a year and month
        ''' number (@ANIO, @MES) by origin and kind, with their amounts.
        ''' </summary>
        Public Overridable Function GetOperaciones() As Object
            Dim table As String = TableOf(BookNameOperacion)
            If String.IsNullOrEmpty(table) Then table = BookNameOperacion
            Return String.Format("SELECT [{1}] AS Origen, [{2}] AS TipoComprobante, COUNT(*) AS Registros, SUM(CAST([{3}] AS DECIMAL(18, 6))) AS Subtotal, " &
                                 "SUM(CAST([{4}] AS DECIMAL(18, 6))) AS Iva, SUM(CAST([{5}] AS DECIMAL(18, 6))) AS Total FROM [{0}] " &
                                 "WHERE NUM_DOC > 0 AND YEAR([{6}]) = @ANIO AND MONTH([{6}]) = @MES GROUP BY [{1}], [{2}]",
                                 table, FieldName.Origen, FieldName.TipoComprobante, FieldName.Subtotal, FieldName.Iva, FieldName.Total, FieldName.FechaTimbrado)
        End Function

#End Region

#Region "Deleting imported UUIDs"

        ''' <summary>Creates #UUIDExistentes, which the caller fills with the UUIDs to delete; it lives in the transaction's session.</summary>
        Public Overridable Sub CreateTableUUIDS_TMP(ByRef transacConnection As SqlTransaction)
            ExecuteStatement(transacConnection, "CREATE TABLE #UUIDExistentes(NUM_DOC NUMERIC(9, 0), UUID NVARCHAR(50))")
        End Sub

        Public Overridable Sub DROPTableUUIDS_TMP(ByRef transacConnection As SqlTransaction)
            ExecuteStatement(transacConnection, "DROP TABLE #UUIDExistentes")
        End Sub

        ''' <summary>
        ''' Deletes the records of the UUIDs in #UUIDExistentes and what hangs from them: their invoice
        ''' and its lines, their taxes, their payment complements and the related documents.
        ''' </summary>
        Public Overridable Sub ExecDeleteUUIDs(ByRef transacConnection As SqlTransaction)
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim master As String = maestra.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(master) Then Return
            Dim sql As New StringBuilder()
            sql.AppendLine("CREATE TABLE #UUIDSELIMINAR(NUM_DOC INT, UUID NVARCHAR(50))")
            sql.AppendFormat("INSERT INTO #UUIDSELIMINAR SELECT G.NUM_DOC, G.[{1}] FROM #UUIDExistentes U INNER JOIN [{0}] G ON G.[{1}] = U.UUID WHERE G.NUM_DOC > 0", master, FieldName.uuid).AppendLine()
            Dim comprobantes As String = maestra.GetHeaderTableName(Facturak.Data.CLS_gComprobanteDAL.m_BookName)
            If Not String.IsNullOrEmpty(comprobantes) Then
                Dim detalle As String = maestra.GetDetailTableName(Facturak.Data.CLS_gComprobanteDAL.m_BookName)
                If Not String.IsNullOrEmpty(detalle) Then
                    sql.AppendFormat("DELETE D FROM [{0}] D INNER JOIN [{1}] C ON C.NUM_DOC = D.NUM_DOC INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = C.IdgMaestra", detalle, comprobantes).AppendLine()
                End If
                sql.AppendFormat("DELETE C FROM [{0}] C INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = C.IdgMaestra", comprobantes).AppendLine()
            End If
            For Each book As String In {"gTraslados", "gRetenciones"}
                Dim taxes As String = maestra.GetHeaderTableName(book)
                If Not String.IsNullOrEmpty(taxes) Then sql.AppendFormat("DELETE T FROM [{0}] T INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = T.IdComprobante", taxes).AppendLine()
            Next
            Dim pagos As String = maestra.GetHeaderTableName("ComplementosPagosPago")
            If Not String.IsNullOrEmpty(pagos) Then
                Dim doctos As String = maestra.GetHeaderTableName("ComplementosPagosDoctoRelacionado")
                If Not String.IsNullOrEmpty(doctos) Then
                    sql.AppendFormat("DELETE D FROM [{0}] D INNER JOIN [{1}] P ON P.NUM_DOC = D.OperacionId INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = P.OperacionId", doctos, pagos).AppendLine()
                End If
                sql.AppendFormat("DELETE P FROM [{0}] P INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = P.OperacionId", pagos).AppendLine()
            End If
            sql.AppendFormat("DELETE G FROM [{0}] G INNER JOIN #UUIDSELIMINAR U ON U.NUM_DOC = G.NUM_DOC", master).AppendLine()
            sql.AppendLine("DROP TABLE #UUIDSELIMINAR")
            ExecuteStatement(transacConnection, sql.ToString())
        End Sub

#End Region

#Region "Branches book version"

        Private Const SucursalesBook As String = "Aud_Sucursales"

        ''' <summary>The version of the branches book's template; empty when it has none.</summary>
        Public Overridable Function getVersionAud_Sucursal() As String
            Dim rows As DataTable = QueryTable("SELECT TOP 1 [Version] FROM [TEMPLATE_DOC] WHERE [Desc_Doc] = @p0", SucursalesBook)
            If rows.Rows.Count = 0 OrElse IsDBNull(rows.Rows(0)(0)) Then Return String.Empty
            Return CStr(rows.Rows(0)(0))
        End Function

        ''' <summary>Stores the version of the branches book's template.</summary>
        Public Overridable Sub UpdateVersionAud_Suc(Version As Object)
            ExecuteStatement("UPDATE [TEMPLATE_DOC] SET [Version] = @p0 WHERE [Desc_Doc] = @p1", If(Version Is Nothing, String.Empty, Version.ToString()), SucursalesBook)
        End Sub

#End Region

    End Class
End Namespace
