' Runs SQL against a SQL Server database through SqlHelper, building each statement with
' String.Format from the caller's table, column and filter text. Read methods return DataTables,
' row counts or column-name lists, and write methods set a status column or delete rows. Status
' handling pairs up: the update methods write a value, and DeleteProcessed removes rows whose
' status is non-blank. The connection string is read from global configuration at construction and
' shared by every method, though several accept a per-call override. Every failure is rethrown as
' a new Exception whose message is the method's label followed by the original message.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.ModelClass
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
    Public Class CLS_InterfazSql_DAL

#Region "Variables"


        ''' <summary>
        ''' Stays Nothing when the configured connection string is null or empty, and methods that
        ''' fall back to it then pass Nothing on to SqlHelper.
        ''' </summary>
        Public Property ConnectionString As String

#End Region

        Public Sub New()
            ' The global setting is copied only when non-empty; the property is public, so a
            ' caller can still assign it after construction.
            If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Fields goes straight after select, so it must be a column list or "*". Filter is a bare
        ''' condition without the where keyword. For example, Fields "UUID, Total", TableName
        ''' "Facturas" and Filter "Total &gt; 0" give "select UUID, Total from Facturas where Total
        ''' &gt; 0".
        ''' </summary>
        Public Function GetComprobantes(TableName As String, Fields As String, Filter As String) As DataTable
            Try
#Region "Validaciones"
                If String.IsNullOrWhiteSpace(TableName) Then
                    Throw New Exception("No se recibió el nombre de la tabla.")
                End If

#End Region

                Dim query As String = String.Empty
                Dim sFilter As String = String.Empty
                Dim Res As DataTable

                If Not String.IsNullOrWhiteSpace(Filter) Then
                    sFilter = String.Format("where {0}", Filter)
                End If

                query = String.Format("select {0} from {1} {2}", Fields, TableName, sFilter)
                Res = SqlHelper.ExecuteDatatable(query, ConnectionString, 600)
                ' The result is named after the source table, so consumers can identify it by
                ' TableName.
                Res.TableName = TableName
                Return Res

            Catch ex As Exception
                ' Only the message is kept, prefixed with the method name; the original exception
                ' is not attached as an inner exception.
                Throw New Exception(String.Format("GetComprobantes: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Single quotes in the name are doubled so it fits inside the literal. A non-blank
        ''' vConnectionString replaces the shared one. When no columns match, the method returns
        ''' Nothing rather than an empty list, so callers must check for it.
        ''' </summary>
        Function GetTableColumns(TableName As String, Optional vConnectionString As String = "") As List(Of String)
            Try

#Region "Validaciones"
                If String.IsNullOrWhiteSpace(TableName) Then
                    Throw New Exception("No se recibió el nombre de la tabla.")
                End If
#End Region
                Dim query As String = String.Format("select COLUMN_NAME from information_schema.columns where TABLE_NAME = '{0}'", TableName.Replace("'", "''"))
                Dim Res As DataTable = SqlHelper.ExecuteDatatable(query, If(String.IsNullOrWhiteSpace(vConnectionString), ConnectionString, vConnectionString))
                Dim list As List(Of String)
                If Res IsNot Nothing AndAlso Res.Rows.Count > 0 Then
                    list = New List(Of String)
                    For Each dato As DataRow In Res.Rows
                        list.Add(dato("COLUMN_NAME").ToString)
                    Next
                    Return list
                End If

                Return Nothing

            Catch ex As Exception
                Throw New Exception(String.Format("GetTableColumns: {0}", ex.Message))
            End Try
        End Function


        ''' <summary>
        ''' Only rows whose status is null or blank after trimming are changed, so a row that is
        ''' already marked stays as it is and the method returns 0. Status itself is not validated
        ''' and may be blank. Table and field names are inserted verbatim and must be valid
        ''' identifiers.
        ''' </summary>
        Function UpdateExternalImportationStatus(TableName As String, UUIDFieldName As String, UUID As String, StatusFieldName As String, Status As String) As Integer
            Try
                If String.IsNullOrWhiteSpace(TableName) Then
                    Throw New Exception("No se recibió el parámetro <TableName>")
                End If
                If String.IsNullOrWhiteSpace(UUIDFieldName) Then
                    Throw New Exception("No se recibió el parámetro <UUIDFieldName>")
                End If
                If String.IsNullOrWhiteSpace(UUID) Then
                    Throw New Exception("No se recibió el parámetro <UUID>")
                End If
                If String.IsNullOrWhiteSpace(StatusFieldName) Then
                    Throw New Exception("No se recibió el parámetro <StatusFieldName>")
                End If

                ' For example, Ext/Estatus/UUID with Status "OK" and UUID "A1" gives "update Ext
                ' set Estatus = 'OK' where UUID = 'A1' and rtrim(isnull(Estatus,'')) = ''".
                Dim query As String = String.Format("update {0} set {1} = '{2}' where {3} = '{4}' and rtrim(isnull({1},'')) = ''", TableName, StatusFieldName, PROCNASA.Funciones.sqlEscape(Status), UUIDFieldName, PROCNASA.Funciones.sqlEscape(UUID))

                Return SqlHelper.ExecuteNonQuery(query, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateExternalImportationStatus: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Uses the opposite predicate to the updates and deletes every row whose status is
        ''' non-blank. Arguments are not checked, so a blank name surfaces as a SQL error wrapped
        ''' with this method's prefix.
        ''' </summary>
        Public Function DeleteProcessed(TableName As String, FieldStatus As String) As Integer
            Try
                Dim query As String = String.Format("Delete from {0} where rtrim(isnull({1},'')) <> ''", TableName, FieldStatus)
                Return SqlHelper.ExecuteNonQuery(query, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("DeleteProcessed: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Lists the database names on the server reached by the shared connection.
        ''' </summary>
        Function GetDatabases() As DataTable
            Try
                Dim query As String = "select name from sys.databases;"
                Return SqlHelper.ExecuteDatatable(query, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetDatabases: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' information_schema.tables covers only the current database and lists views as well as
        ''' base tables.
        ''' </summary>
        Function GetTablesName() As DataTable
            Try
                Dim query As String = "select table_name from information_schema.tables;"
                Return SqlHelper.ExecuteDatatable(query, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetDatabases: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Unlike GetTableColumns, this returns the DataTable itself, with the column aliased
        ''' ColumnName. A null or empty name returns Nothing instead of throwing, while a
        ''' whitespace-only name reaches the query and yields no rows.
        ''' </summary>
        Function GetColumnsNameByExternalTable(TableName As String) As DataTable
            Try
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim query As String = String.Format("SELECT COLUMN_NAME as [ColumnName] FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = N'{0}'", TableName.Replace("'", "''"))
                    Return SqlHelper.ExecuteDatatable(query, ConnectionString)
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("GetColumnsNameByTable: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Filter uses the same bare-condition form as GetCFDIByRange, so with equal arguments the
        ''' count matches the rows that paging walks through. The scalar is converted with CInt.
        ''' </summary>
        Function GetTotalCFDI(TableName As String, Filter As String, Optional _ConnectionString As String = "") As Integer
            Try
                If String.IsNullOrEmpty(_ConnectionString) Then
                    _ConnectionString = ConnectionString
                End If

                If Not String.IsNullOrEmpty(Filter) Then
                    Filter = String.Format(" WHERE {0}", Filter)
                End If

                Dim Res As Integer = CInt(SqlHelper.ExecuteScalar(String.Format("select count(*) from {0} {1}", TableName, Filter), _ConnectionString))

                Return Res

            Catch ex As Exception
                Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' OFFSET/FETCH requires ORDER BY, so ColumnOrder must be non-empty; a unique order keeps
        ''' pages from overlapping. Offset 200 with Top 100 returns rows 201 to 300 of the ordered
        ''' set.
        ''' </summary>
        Function GetCFDIByRange(TableName As String, Offset As Integer, Top As Integer, Filter As String, ColumnOrder As String, Optional _ConnectionString As String = "") As DataTable
            Try
                If String.IsNullOrEmpty(_ConnectionString) Then
                    _ConnectionString = ConnectionString
                End If

                If Not String.IsNullOrEmpty(Filter) Then
                    Filter = String.Format(" WHERE {0}", Filter)
                End If

                Dim Res As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} {1} ORDER BY {2} OFFSET {3} ROWS FETCH NEXT {4} ROWS ONLY", TableName, Filter, ColumnOrder, Offset, Top), _ConnectionString)

                Return Res

            Catch ex As Exception
                Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' The [XML] is not null condition is always added, so the table must have a column named
        ''' XML. Rows without it are skipped here but still counted by GetTotalCFDI. Columns becomes
        ''' the select list.
        ''' </summary>
        Function GetXMLCFDIByRange(TableName As String, Offset As Integer, Top As Integer, Columns As String, Filter As String, ColumnOrder As String, Optional _ConnectionString As String = "") As DataTable
            Try
                If String.IsNullOrEmpty(_ConnectionString) Then
                    _ConnectionString = ConnectionString
                End If

                If Not String.IsNullOrEmpty(Filter) Then
                    Filter = String.Format(" WHERE {0} and [XML] is not null", Filter)
                Else
                    Filter = " WHERE [XML] is not null"
                End If

                Dim Res As DataTable = SqlHelper.ExecuteDatatable(String.Format("select  {5} from {0} {1} ORDER BY {2} OFFSET {3} ROWS FETCH NEXT {4} ROWS ONLY ", TableName, Filter, ColumnOrder, Offset, Top, Columns), _ConnectionString)

                Return Res

            Catch ex As Exception
                Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' List goes verbatim into IN(...), so it must already be a comma-separated and, where
        ''' needed, quoted key list such as 'A1','B2'. ValueUpdate becomes an empty string when
        ''' Nothing, and its quotes are doubled. The affected-row count comes back as a string. An
        ''' empty List or TableName returns "0" without touching the database.
        ''' </summary>
        Public Function UpdateStatuImport(TableName As String, List As String, ColumnUpdate As String, ColumnKey As String, ValueUpdate As String, Optional _ConnectionString As String = "") As String
            Try
                If String.IsNullOrEmpty(_ConnectionString) Then
                    _ConnectionString = ConnectionString
                End If
                If Not String.IsNullOrEmpty(List) AndAlso Not String.IsNullOrEmpty(TableName) Then
                    Dim jobUpdateStatus = New StringBuilder
                    jobUpdateStatus.AppendFormat("UPDATE {0} SET {4} = '{1}' WHERE {2} IN({3})", TableName, If(ValueUpdate, String.Empty).Replace("'", "''"), ColumnKey, List, ColumnUpdate)
                    ' The exact statement is written to a text file named with the current
                    ' timestamp before it runs, so a record remains even if execution fails.
                    CLS_FileAccess.WriteTextFile(String.Format("{0}.txt", Date.Now.ToString("yyyyMMddhhmmss")), jobUpdateStatus.ToString)
                    Return CStr(SqlHelper.ExecuteNonQuery(jobUpdateStatus.ToString, _ConnectionString))
                Else
                    Return CStr(0)

                End If

            Catch ex As Exception
                Throw New Exception(String.Format("UpdateStatuImport: {0}", ex.Message))
            End Try
        End Function

    End Class
End Namespace
