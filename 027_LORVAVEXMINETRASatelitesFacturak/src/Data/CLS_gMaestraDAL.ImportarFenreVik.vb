' Builds and runs two kinds of database work for the partial CLS_gMaestraDAL class: a T-SQL script
' that ranks suppliers by net purchase total, and an import that copies rows from an Oracle
' ref-cursor function into a SQL Server staging table. The report picks its header and detail
' table names through eBOOK.DataLayer.CLS_MAESTRA, based on the satellite number, and sends the
' whole script as one batch. The import checks the staging table with ExisteTabla and empties it.
' It then filters the Oracle rows in memory, writes them in one SqlTransaction, and runs the SQL
' that ComerPROV_Update_Proveedor returns. Both methods use the class's ConnectionString, which
' the import may replace before the rest of its work. On failure the import empties the staging
' table again and hands the error back as its returned string.
#Region "IMPORTS"
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports Oracle.ManagedDataAccess.Client
#End Region


Namespace Data

    Partial Public Class CLS_gMaestraDAL

#Region "Reporte Compras por Proveedor 80/20"

        ''' <summary>
        ''' Generates a report script that nets income invoices against credit notes per supplier
        ''' RFC and gives each supplier's share of the overall net total. The script is run here,
        ''' and the caller only receives a table label string.
        ''' </summary>
        Public Function GerReporteComprasProveedores8020GenericScript(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames) As String
            Dim dataLayerMaestra As eBOOK.DataLayer.CLS_MAESTRA

            Dim gtableName As Object
            Dim g2tableName As Object
            Dim gWhereTable As String
            Dim g2WhereTable As String
            Try
                dataLayerMaestra = New eBOOK.DataLayer.CLS_MAESTRA()
                gtableName = String.Empty
                g2tableName = String.Empty
                gWhereTable = String.Empty
                Dim s_HeaderTableX As String = String.Empty
                g2WhereTable = String.Empty
                ' Satellite 1 selects the XML reception tables and any other value selects the PDF
                ' ones. Both branches take the header table from the "A" key; only the detail
                ' table key (R or P) and the label differ.
                If (Satellite = 1) Then
                    gtableName = dataLayerMaestra.GetHeaderTableName(String.Format("{0}", "RECEPCION_CFDI_XML_A"))
                    gWhereTable = "[Recepcion_XML.tb_cfdi_xml]"
                    g2tableName = dataLayerMaestra.GetHeaderTableName("RECEPCION_CFDI_XML_R")
                    g2WhereTable = "[Recepcion_XML.tb_cfdi_xml]"

                Else
                    gtableName = dataLayerMaestra.GetHeaderTableName("RECEPCION_CFDI_XML_A")
                    gWhereTable = "[Recepcion_PDF.tb_cfdi_xml]"
                    g2tableName = dataLayerMaestra.GetHeaderTableName("RECEPCION_CFDI_XML_P")
                    g2WhereTable = "[Recepcion_PDF.tb_cfdi_xml]"

                End If
                ' FiltrarXTipoCambioPesos only decides which text goes into the SQL comment
                ' written at the top of the script; it does not change any column or filter.
                If (FiltrarXTipoCambioPesos(gWhereTable)) Then
                    s_HeaderTableX = "TIPO DE CAMBIO EN PESOS"
                Else
                    s_HeaderTableX = "TIPO DE CAMBIO ORIGINAL"
                End If
                Dim sbReporteComprasProveedor8020 As New System.Text.StringBuilder
                sbReporteComprasProveedor8020.AppendLine($"-- {s_HeaderTableX} {gWhereTable}")
                ' Drops a leftover temp table of the same name in the session first, so the CREATE
                ' TABLE below does not fail when the script runs again on a pooled connection.
                sbReporteComprasProveedor8020.AppendLine("if OBJECT_ID('TempDB..#ReporteComprasProveedores8020') is not null")
                sbReporteComprasProveedor8020.AppendLine("BEGIN")
                sbReporteComprasProveedor8020.AppendLine("	DROP TABLE #ReporteComprasProveedores8020")
                sbReporteComprasProveedor8020.AppendLine("END")
                ' Starts at 0 so that the later percentage guard sees zero rather than NULL when
                ' nothing was inserted.
                sbReporteComprasProveedor8020.AppendLine("DECLARE @TotalGeneral DECIMAL(18,2)")
                sbReporteComprasProveedor8020.AppendLine("SET @TotalGeneral = 0")
                sbReporteComprasProveedor8020.AppendLine()
                sbReporteComprasProveedor8020.AppendLine("SET NOCOUNT ON")
                ' Both INSERTs below fill this table by position, so their SELECT expressions must
                ' stay in this exact column order: RFC, name, then IVA, subtotal and total, each
                ' as an exchange-rate value followed by the raw value.
                sbReporteComprasProveedor8020.AppendLine("CREATE TABLE #ReporteComprasProveedores8020
                            (
                                [RFC Proveedor]              VARCHAR (13) COLLATE Modern_Spanish_CI_AS NULL,
                                [Proveedor]                  VARCHAR (255) COLLATE Modern_Spanish_CI_AS NULL,
                                [Total IVA TC]               DECIMAL (18,2) NULL,
                                [Total IVA]                  DECIMAL (18,2) NULL,
                                [Total Sub Total TC]         DECIMAL (18,2) NULL,
                                [Total Sub Total]            DECIMAL (18,2) NULL,
                                [Total TC]                   DECIMAL (18,2) NULL,
                                [Total]                      DECIMAL (18,2) NULL
                            );")
                sbReporteComprasProveedor8020.AppendLine()

                ' Adds one row per detail record of each income ('I') document, joined on
                ' IdgMaestra = A.Id. Each TC column multiplies by the header exchange rate. For
                ' example, TipoDeCambio 17.5 and Total 100 give Total TC 1750 and Total 100.
                sbReporteComprasProveedor8020.AppendLine("INSERT INTO #ReporteComprasProveedores8020")
                sbReporteComprasProveedor8020.AppendLine($"SELECT A.{FieldMaestra.RFCEmisor}, A.{FieldMaestra.RazonSocialEmisor}")
                sbReporteComprasProveedor8020.AppendLine("-- INGRESOS")
                sbReporteComprasProveedor8020.AppendLine($"	, A.{FieldMaestra.TipoDeCambio} * C.{FieldComprobante.Iva}")
                sbReporteComprasProveedor8020.AppendLine($"	, C.{FieldComprobante.Iva}")
                sbReporteComprasProveedor8020.AppendLine("-- SUB TOTAL")
                sbReporteComprasProveedor8020.AppendLine("-- ==============================")
                sbReporteComprasProveedor8020.AppendLine($"	, A.{FieldMaestra.TipoDeCambio} * C.{FieldComprobante.Subtotal}")
                sbReporteComprasProveedor8020.AppendLine($"	, C.{FieldComprobante.Subtotal}")
                sbReporteComprasProveedor8020.AppendLine("-- TOTAL")
                sbReporteComprasProveedor8020.AppendLine("-- ==============================")
                sbReporteComprasProveedor8020.AppendLine($"	, A.{FieldMaestra.TipoDeCambio} * C.{FieldComprobante.Total}")
                sbReporteComprasProveedor8020.AppendLine($"	, C.{FieldComprobante.Total}")
                sbReporteComprasProveedor8020.AppendLine("FROM")
                sbReporteComprasProveedor8020.AppendLine($"	{gtableName} A WITH (NOLOCK)")
                sbReporteComprasProveedor8020.AppendLine($"	INNER JOIN {g2tableName} C WITH (NOLOCK) ON C.{FieldComprobante.IdgMaestra} = A.Id")
                sbReporteComprasProveedor8020.AppendLine("WHERE")
                ' Keeps only documents that have an Origen and a FechaFacturacion and are not
                ' cancelled. ISNULL makes a NULL Cancelado count as not cancelled.
                sbReporteComprasProveedor8020.AppendLine($"	A.{FieldMaestra.Origen} IS NOT NULL AND A.{FieldMaestra.TipoComprobante} = 'I'")
                sbReporteComprasProveedor8020.AppendLine($"	AND ISNULL(A.{FieldMaestra.Cancelado}, 0) = 0 AND A.{FieldMaestra.FechaFacturacion} IS NOT NULL")
                sbReporteComprasProveedor8020.AppendLine()

                ' Credit notes ('E') go through the same select with every amount negated, so
                ' grouping nets them. An invoice of 500 and a credit note of 100 for one RFC sum
                ' to 400.
                sbReporteComprasProveedor8020.AppendLine("INSERT INTO #ReporteComprasProveedores8020")
                sbReporteComprasProveedor8020.AppendLine($"SELECT A.{FieldMaestra.RFCEmisor}, A.{FieldMaestra.RazonSocialEmisor}")
                sbReporteComprasProveedor8020.AppendLine("-- ==============================")
                sbReporteComprasProveedor8020.AppendLine($"	, A.{FieldMaestra.TipoDeCambio} * C.{FieldComprobante.Iva} * -1")
                sbReporteComprasProveedor8020.AppendLine($"	, C.{FieldComprobante.Iva} * -1")
                sbReporteComprasProveedor8020.AppendLine("-- SUB TOTAL")
                sbReporteComprasProveedor8020.AppendLine("-- ==============================")
                sbReporteComprasProveedor8020.AppendLine($"	, A.{FieldMaestra.TipoDeCambio} * C.{FieldComprobante.Subtotal} * -1")
                sbReporteComprasProveedor8020.AppendLine($"	, C.{FieldComprobante.Subtotal} * -1")
                sbReporteComprasProveedor8020.AppendLine("-- TOTAL")
                sbReporteComprasProveedor8020.AppendLine("-- ==============================")
                sbReporteComprasProveedor8020.AppendLine($"	, A.{FieldMaestra.TipoDeCambio} * C.{FieldComprobante.Total} * -1")
                sbReporteComprasProveedor8020.AppendLine($"	, C.{FieldComprobante.Total} * -1")
                sbReporteComprasProveedor8020.AppendLine("FROM")
                sbReporteComprasProveedor8020.AppendLine($"	{gtableName} A WITH (NOLOCK)")
                sbReporteComprasProveedor8020.AppendLine($"	INNER JOIN {g2tableName} C WITH (NOLOCK) ON C.{FieldComprobante.IdgMaestra} = A.Id")
                sbReporteComprasProveedor8020.AppendLine("WHERE")
                sbReporteComprasProveedor8020.AppendLine($"	A.{FieldMaestra.Origen} IS NOT NULL AND A.{FieldMaestra.TipoComprobante} = 'E'")
                sbReporteComprasProveedor8020.AppendLine($"	AND ISNULL(A.{FieldMaestra.Cancelado}, 0) = 0 AND A.{FieldMaestra.FechaFacturacion} IS NOT NULL")
                sbReporteComprasProveedor8020.AppendLine()

                ' Grand total of the raw [Total] column, not the exchange-rate one. ISNULL gives 0
                ' when the temp table is empty, since SUM over no rows yields NULL.
                sbReporteComprasProveedor8020.AppendLine("SELECT @TotalGeneral = ISNULL(SUM([Total]), 0)")
                sbReporteComprasProveedor8020.AppendLine("FROM #ReporteComprasProveedores8020")
                sbReporteComprasProveedor8020.AppendLine()
                sbReporteComprasProveedor8020.AppendLine("-- PROVEEDORES 80/20")
                sbReporteComprasProveedor8020.AppendLine()
                ' Collapses the rows to one per RFC. MAX chooses one name when the same RFC was
                ' stored with different spellings.
                sbReporteComprasProveedor8020.AppendLine("SELECT")
                sbReporteComprasProveedor8020.AppendLine("	[RFC Proveedor],")
                sbReporteComprasProveedor8020.AppendLine("	MAX([Proveedor]) AS [Proveedor],")
                sbReporteComprasProveedor8020.AppendLine("	SUM([Total]) AS [Total]")
                sbReporteComprasProveedor8020.AppendLine("INTO #ReporteProveedores8020")
                sbReporteComprasProveedor8020.AppendLine("FROM #ReporteComprasProveedores8020")
                sbReporteComprasProveedor8020.AppendLine("GROUP BY [RFC Proveedor]")
                sbReporteComprasProveedor8020.AppendLine()
                sbReporteComprasProveedor8020.AppendLine("SELECT [RFC Proveedor], MAX([Proveedor]) AS [Proveedor],")
                ' Share of the grand total as a percentage. A supplier total of 250 out of 1000
                ' gives 25. A zero grand total returns 0 instead of dividing by zero.
                sbReporteComprasProveedor8020.AppendLine("	CASE WHEN @TotalGeneral = 0 THEN 0 ELSE SUM([Total]) * 100 / @TotalGeneral END AS [Porcentaje],")
                sbReporteComprasProveedor8020.AppendLine("	SUM([Total]) AS [Total]")
                sbReporteComprasProveedor8020.AppendLine("FROM #ReporteProveedores8020")
                sbReporteComprasProveedor8020.AppendLine("GROUP BY [RFC Proveedor]")
                sbReporteComprasProveedor8020.AppendLine()
                ' Sorts the final result with the largest supplier total first.
                sbReporteComprasProveedor8020.AppendLine("ORDER BY [Total] DESC")
                ' Both temp tables are dropped at the end of the batch, so nothing remains in the
                ' session after it runs.
                sbReporteComprasProveedor8020.AppendLine("DROP TABLE #ReporteProveedores8020")
                sbReporteComprasProveedor8020.AppendLine("DROP TABLE #ReporteComprasProveedores8020")


                ' The whole script goes to SqlHelper.ExecuteNonQuery as one batch on
                ' ConnectionString, so the temp tables and @TotalGeneral live only within that
                ' single execution.
                SqlHelper.ExecuteNonQuery(sbReporteComprasProveedor8020.ToString(), ConnectionString)
                ' Returns g2WhereTable, which holds the same bracketed label as gWhereTable in
                ' both branches.
                Return g2WhereTable
            Catch ex As Exception
                ' Any failure while building or running the script is passed on to the caller as
                ' an exception.
                Throw ex
            End Try
        End Function

#End Region

#Region "IMPORTAR FENREVIK GUARDATA"
        ''' <summary>
        ''' Importar los datos de la fenreVik en la tb_maestra
        ''' </summary>
        ''' <param name="FHAINI"></param>
        ''' <param name="FHAFIN"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ImportarFenreVikGuardata(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String,
                                                ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String,
                                                ByVal Origen As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String,
                                                ByVal Procedimiento As String, ByVal MultiEmpresa As Integer, ByVal LicenciaM As String, ByVal Id_proyecto As Integer,
                                                ByVal ConexionStringNuevo As String, ByVal TablaActiva As String, ByVal RFC_Empresa As String) As String
            ' Returns an empty string on success and "Conexion realizada" when no Oracle row
            ' matches the company filter; otherwise it returns error text. Only a missing staging
            ' table raises an exception, because that check runs before the Try.
            Dim transaccionSql As SqlTransaction
            Dim dataSetDestino As New DataSet
            Dim dataset_Oracle As New DataSet
            Dim sbEliminarDatos_Temporal As New StringBuilder
            Dim rowDestino, rowOrigen As DataRow
            Dim adapterSQLServer As SqlDataAdapter
            Dim Conexion_SqlServer As SqlConnection
            Dim command_oracle As OracleCommand
            Dim connection As OracleConnection = Nothing
            ' Set later to the number of rows the Oracle cursor returned before filtering, and
            ' written into Folio_cancelado on every imported row.
            Dim FungiomTipoDocAnticipos As Integer = 0
            ' Uses ConnectionString as it stands on entry, before ConexionStringNuevo may replace
            ' it below.
            If Not ExisteTabla(TablaActiva, ConnectionString) Then
                Throw New ArgumentException($"La tabla {TablaActiva} no existe.", NameOf(TablaActiva))
            End If
            Try
                ' Truncate plus RESEED 0 empties the staging table and restarts its identity. The
                ' same builder is run again as cleanup on each failure path after the Oracle read.
                sbEliminarDatos_Temporal.AppendLine($"Truncate TABLE {TablaActiva}")

                sbEliminarDatos_Temporal.AppendLine($"DBCC CHECKIDENT ('{TablaActiva}',RESEED,0)")
                SqlHelper.ExecuteNonQuery(sbEliminarDatos_Temporal.ToString(), ConnectionString)
                'ACTUALIZACION DE BASE DE DATOS
                If Not String.IsNullOrEmpty(ConexionStringNuevo) Then
                    ConnectionString = ConexionStringNuevo
                End If
                Dim dataLayerMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }

                Dim headerTable As Object = dataLayerMaestra.GetHeaderTableName("RECEPCION_CFDI_XML_A")

                Dim s_DeleteHistory As New StringBuilder
                ' Empties the table again on the database now in use, which may differ from the
                ' one truncated above.
                s_DeleteHistory.AppendLine($"Delete from {TablaActiva}")
                SqlHelper.ExecuteNonQuery(String.Format(s_DeleteHistory.ToString()), ConnectionString)
                '=================CONECCION SQL SERVER=================
                Conexion_SqlServer = New SqlConnection(ConnectionString)
                Conexion_SqlServer.Open()
                ' Select * with AddWithKey loads the primary key into the schema, which
                ' SqlCommandBuilder needs to build the update and delete commands. Filling the
                ' just-emptied table mainly gives NewRow its column layout.
                adapterSQLServer = New SqlDataAdapter($"select * from {TablaActiva}", Conexion_SqlServer)
                adapterSQLServer.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim commandBuilder As New SqlCommandBuilder(adapterSQLServer)
                adapterSQLServer.InsertCommand = commandBuilder.GetInsertCommand()
                adapterSQLServer.UpdateCommand = commandBuilder.GetUpdateCommand()
                adapterSQLServer.DeleteCommand = commandBuilder.GetDeleteCommand()
                adapterSQLServer.Fill(dataSetDestino, TablaActiva)

                '==================CONECCION ORACLE================
                connection = New OracleConnection($"data source={m_Servidor}.oracle-host.example:{m_puerto}/{m_database};user id={m_usuario};password={m_password}")
                ' If Oracle cannot be opened, the SQL connection is closed and the exception text
                ' is returned instead of thrown, leaving the staging table empty.
                Try
                    connection.Open()
                Catch ex As Exception
                    connection.Close()
                    Conexion_SqlServer.Close()
                    Return ex.ToString()
                End Try
                '==================COMMAND=================

                command_oracle = New OracleCommand
                Try
                    command_oracle.Connection = connection
                    ' The call target is qualified as database.package.function and is executed as
                    ' a stored procedure.
                    command_oracle.CommandText = $"{m_database}.{PaqueteOracle}.{FuncionProveedores}"
                    command_oracle.CommandType = CommandType.StoredProcedure
                    ' BindByName makes Oracle match the parameters by name, so their order in the
                    ' collection does not matter.
                    command_oracle.BindByName = True
                    ' Both date bounds are sent as Oracle Decimal values taken straight from the
                    ' integer arguments.
                    command_oracle.Parameters.Add(New OracleParameter("a_fhaini", OracleDbType.Decimal)).Value = FHAINI
                    command_oracle.Parameters.Add(New OracleParameter("a_fhafin", OracleDbType.Decimal)).Value = FHAFIN
                    '==================RETURNS VALUES=================
                    command_oracle.Parameters.Add("v_res", OracleDbType.RefCursor).Direction = ParameterDirection.ReturnValue

                    ' Fill runs the function and reads the v_res ref cursor into a table named
                    ' after TablaActiva. Because that is the only table in the new DataSet, later
                    ' code reads it as Tables(0).
                    Dim oraclesSDA = New OracleDataAdapter(command_oracle)
                    oraclesSDA.Fill(dataset_Oracle, TablaActiva)
                    ' Both branches end with the row count. A cursor of 37 rows puts 37 in
                    ' Folio_cancelado on each copied row, even if the filter below keeps fewer
                    ' rows.
                    If (dataset_Oracle.Tables(0).Rows.Count = 0) Then
                        FungiomTipoDocAnticipos = 0
                    Else
                        FungiomTipoDocAnticipos = dataset_Oracle.Tables(0).Rows.Count
                    End If
                Catch ex As Exception
                    ' A failed Oracle call empties the staging table again, closes both
                    ' connections and returns the exception text.
                    SqlHelper.ExecuteNonQuery(sbEliminarDatos_Temporal.ToString(), ConnectionString)
                    connection.Close()
                    Conexion_SqlServer.Close()
                    Return ex.ToString()
                End Try
                Dim rowsProveedores As DataRow()
                ' A Nothing RFC_Empresa becomes an empty filter value. Single quotes are doubled
                ' so the value stays one literal inside the DataTable.Select expression, e.g.
                ' O'Neil becomes 'O''Neil'.
                Dim rfcFiltro As String = If(RFC_Empresa, String.Empty).Replace("'", "''")
                Select Case Origen

                    ' PROVEEDOR and ACREEDOR both match the company RFC against RFCEMP. CLIENTE
                    ' compares the same value against CDGCLI.
                    Case Entity.CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString()
                        rowsProveedores = dataset_Oracle.Tables(0).Select($"RFCEMP = '{rfcFiltro}' ")
                    Case Entity.CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString()
                        rowsProveedores = dataset_Oracle.Tables(0).Select($"RFCEMP = '{rfcFiltro}' ")
                    Case Entity.CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString()
                        rowsProveedores = dataset_Oracle.Tables(0).Select($"CDGCLI = '{rfcFiltro}' ")

                End Select
                ' When nothing matches, the method returns early with the staging table left empty
                ' and no transaction opened.
                If (rowsProveedores.Length = 0) Then
                    connection.Close()
                    Conexion_SqlServer.Close()
                    Return "Conexion realizada"
                End If
                For Each rowOrigen In rowsProveedores
                    ' Any exception while copying one row stops the import and is handled
                    ' by the outer Catch.
                    Try
                        ' Rows without a NUMFOL value are skipped and never reach the staging
                        ' table.
                        If IsDBNull(rowOrigen.Item("NUMFOL")) OrElse String.IsNullOrEmpty(rowOrigen.Item("NUMFOL")) Then

                            Continue For

                        End If
                        ' NewRow takes the destination schema loaded by Fill. Added rows stay in
                        ' memory until adapterSQLServer.Update sends them.
                        rowDestino = dataSetDestino.Tables(TablaActiva).NewRow
                        rowDestino.Item("NUMFOL") = rowOrigen.Item("NUMFOL")
                        rowDestino.Item("FECEMI") = rowOrigen.Item("FECEMI")
                        rowDestino.Item("FECREC") = rowOrigen.Item("FECREC")
                        rowDestino.Item("FECCON") = rowOrigen.Item("FECCON")
                        rowDestino.Item("SERFOL") = rowOrigen.Item("SERFOL")
                        If IsDBNull(rowOrigen.Item("RFCEMI")) Then
                            rowDestino.Item("RFCEMI") = DBNull.Value
                        Else
                            rowDestino.Item("RFCEMI") = rowOrigen.Item("RFCEMI")
                        End If
                        If IsDBNull(rowOrigen.Item("NOMEMI")) Then
                            rowDestino.Item("NOMEMI") = DBNull.Value
                        Else
                            rowDestino.Item("NOMEMI") = rowOrigen.Item("NOMEMI")
                        End If
                        rowDestino.Item("RFCEMP") = rowOrigen.Item("RFCEMP")
                        rowDestino.Item("NOMEMP") = rowOrigen.Item("NOMEMP")
                        rowDestino.Item("CDGCLI") = rowOrigen.Item("CDGCLI")
                        rowDestino.Item("NOMCLI") = rowOrigen.Item("NOMCLI")
                        rowDestino.Item("a_subtot") = rowOrigen.Item("a_subtot")
                        rowDestino.Item("a_iva") = rowOrigen.Item("a_iva")
                        rowDestino.Item("a_total") = rowOrigen.Item("a_total")
                        ' Origen is stored as an empty string and Fecha_cancelado as NULL on every
                        ' imported row, whatever the Oracle row held.
                        rowDestino.Item("Origen") = String.Empty
                        rowDestino.Item("Fecha_cancelado") = DBNull.Value
                        rowDestino.Item("Folio_cancelado") = FungiomTipoDocAnticipos
                        dataSetDestino.Tables(TablaActiva).Rows.Add(rowDestino)
                    Catch ex As Exception
                        Throw
                    End Try
                Next
                ' SqlClient requires each command run on a connection with a pending local
                ' transaction to carry that transaction. Because of that, the transaction is
                ' assigned to every generated command.
                transaccionSql = Conexion_SqlServer.BeginTransaction
                adapterSQLServer.InsertCommand.Transaction = transaccionSql
                adapterSQLServer.UpdateCommand.Transaction = transaccionSql
                adapterSQLServer.DeleteCommand.Transaction = transaccionSql
                Try
                    ' Update sends one INSERT for each row added above, all inside the
                    ' transaction, so the commit stores either all of them or none.
                    adapterSQLServer.Update(dataSetDestino, TablaActiva)
                    transaccionSql.Commit()
                Catch ex As Exception
                    ' Rolls back the partial insert, runs the truncate script as well, and returns
                    ' the error text.
                    transaccionSql.Rollback()
                    SqlHelper.ExecuteNonQuery(sbEliminarDatos_Temporal.ToString(), ConnectionString)
                    connection.Close()
                    Conexion_SqlServer.Close()
                    Return ex.ToString()
                End Try
                Dim dt_Order_table_destino As New DataTable()

                Try

                    ' All three origins make the same ComerPROV_Update_Proveedor call. The SQL it
                    ' returns is executed, and its result table is inspected below.
                    Select Case Origen

                        Case Entity.CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString()
                            dt_Order_table_destino = SqlHelper.ExecuteDatatable(ComerPROV_Update_Proveedor(TablaActiva, Origen, ConnectionString, RFC_Empresa), ConnectionString)
                        Case Entity.CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString()
                            dt_Order_table_destino = SqlHelper.ExecuteDatatable(ComerPROV_Update_Proveedor(TablaActiva, Origen, ConnectionString, RFC_Empresa), ConnectionString)
                        Case Entity.CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString()
                            dt_Order_table_destino = SqlHelper.ExecuteDatatable(ComerPROV_Update_Proveedor(TablaActiva, Origen, ConnectionString, RFC_Empresa), ConnectionString)
                    End Select
                    ' A non-empty Proveedor_creado in the first result row counts as a failure,
                    ' and its text becomes the exception message.
                    If (dt_Order_table_destino.Rows().Count >= 1) Then
                        If (Not String.IsNullOrEmpty(dt_Order_table_destino(0)("Proveedor_creado").ToString())) Then
                            Throw New Exception($"{dt_Order_table_destino(0)("Proveedor_creado").ToString()}")
                        End If
                    End If
                Catch ex As Exception
                    ' The new exception thrown here reaches the outer Catch, which truncates
                    ' TablaActiva and returns the message. This means the rows just committed are
                    ' removed as well.
                    connection.Close()
                    Conexion_SqlServer.Close()
                    If (dt_Order_table_destino IsNot Nothing AndAlso dt_Order_table_destino.Rows.Count > 0) Then
                        Throw New Exception($"{dt_Order_table_destino(0)("Proveedor_creado").ToString()}")
                    Else
                        Throw New Exception($"{ex.Message}")
                    End If

                End Try

                ' Success path: both connections are closed and the empty string signals success
                ' to the caller.
                connection.Close()
                Conexion_SqlServer.Close()

                Return String.Empty
            Catch ex As Exception
                'borrar los datos guardados en la tabla de paso
                If connection IsNot Nothing Then connection.Close()
                If Conexion_SqlServer IsNot Nothing Then Conexion_SqlServer.Close()
                ' The outer cleanup closes only the connections that were created, truncates the
                ' staging table on the current ConnectionString, and returns just the exception
                ' Message rather than the full text.
                SqlHelper.ExecuteNonQuery(sbEliminarDatos_Temporal.ToString(), ConnectionString)
                Return ex.Message

            End Try

        End Function

        ''' <summary>
        ''' Reports whether a user table with this name exists on the given connection. The name may
        ''' be schema-qualified, because OBJECT_ID resolves multi-part names. A blank or whitespace
        ''' name returns False without connecting.
        ''' </summary>
        Private Shared Function ExisteTabla(ByVal nombreTabla As String, ByVal cadenaConexion As String) As Boolean
            If String.IsNullOrWhiteSpace(nombreTabla) Then
                Return False
            End If
            Using conexion As New SqlConnection(cadenaConexion)
                ' OBJECT_ID with type N'U' yields an id only for a user table and NULL for
                ' anything else, including views. The name is passed as a parameter, not spliced
                ' into the SQL.
                Using comando As New SqlCommand("SELECT OBJECT_ID(@nombre, N'U')", conexion)
                    comando.Parameters.Add("@nombre", SqlDbType.NVarChar, 776).Value = nombreTabla
                    conexion.Open()
                    Dim resultado As Object = comando.ExecuteScalar()
                    ' A NULL from OBJECT_ID comes back as DBNull, so both Nothing and DBNull mean
                    ' the table was not found.
                    Return resultado IsNot Nothing AndAlso Not IsDBNull(resultado)
                End Using
            End Using
        End Function

#End Region

    End Class

End Namespace
