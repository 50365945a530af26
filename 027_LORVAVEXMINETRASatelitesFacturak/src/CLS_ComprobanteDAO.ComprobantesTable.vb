Imports System.Text
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer 'Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer 'BLL
Imports LORVAVEX.EVRERA.DataAccess 'PROCNASA.DAL
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Util.DAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCFDi
Imports System.Xml.Serialization
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data
Imports ThoughtWorks.QRCode.Codec.Util
Imports System.Data.SqlClient
Imports DevExpress.XtraReports.UI
Imports System.Drawing
Imports LorvavexOCR
Imports Procnasa
Imports LORVAVEX.MINETRA.CoreFoundation.CFDLib
Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    Private Function GetCheckComprobantesSQL() As String
        Try
            Dim sql As New StringBuilder("SET ANSI_WARNINGS OFF")
            sql.AppendLine()
            sql.AppendLine("SET ARITHABORT OFF")
            sql.AppendLine()
            sql.AppendLine("DECLARE @LIBRO VARCHAR(50) = {0}")
            sql.AppendLine("DECLARE @FECHA_INICIAL SMALLDATETIME = {1}")
            sql.AppendLine("DECLARE @FECHA_FINAL SMALLDATETIME = {2}")
            sql.AppendLine("DECLARE @ESTADO_EMISOR INT = {3}")
            sql.AppendLine("DECLARE @ESTADO_SAT INT = {4}")
            sql.AppendLine("DECLARE @TIPOS_CHEQUEO VARCHAR(MAX) = {5}")
            sql.AppendLine("DECLARE @BUSCAR VARCHAR(50) = {6}")
            sql.AppendLine("DECLARE @REMISION INT = {7}")
            sql.AppendLine("DECLARE @TIMBRADO INT = {8}")
            sql.AppendLine("DECLARE @TIPO_COMPROBANTE INT = {9}")
            sql.AppendLine("SET @FECHA_INICIAL = CONVERT(DATE,@FECHA_INICIAL)")
            sql.AppendLine("SET @FECHA_FINAL = CONVERT(DATE,@FECHA_FINAL)")
            sql.AppendLine("    DECLARE @TABLE_CHEQUEO TABLE (")
            sql.AppendLine("    ID INT NOT NULL,")
            sql.AppendLine("    EstadoSAT_Id INT NOT NULL,")
            sql.AppendLine("    Cancelado_SAT BIT NOT NULL")
            sql.AppendLine("    )")
            sql.AppendLine("    DECLARE @SQL VARCHAR(MAX)")
            sql.AppendLine("                    SET @SQL = ' AND (FECHA_EMISION BETWEEN '''+CONVERT(char(20),@FECHA_INICIAL)+''' AND '''+CONVERT(char(20),@FECHA_FINAL)+''' )'")
            sql.AppendLine("    IF NOT OBJECT_ID('TEMPDB..#ESTADOS_INTEGRIDAD') IS NULL DROP TABLE #ESTADOS_INTEGRIDAD")
            sql.AppendLine("        CREATE TABLE #ESTADOS_INTEGRIDAD (")
            sql.AppendLine("        ID INT, ESTADO_INTEGRIDAD NVARCHAR(1), UUID NVARCHAR(50))")
            sql.AppendLine()
            sql.AppendLine("        DECLARE @BOOK_NAME VARCHAR(50)")
            sql.AppendLine("DECLARE @cur as CURSOR")
            sql.AppendLine()
            sql.AppendLine("SET @cur = CURSOR FOR")
            sql.AppendLine("                 SELECT O.[NAME]")
            sql.AppendLine("                    FROM SYSCOLUMNS CO INNER JOIN SYSOBJECTS O ON CO.ID = O.ID")
            sql.AppendLine("                    WHERE CO.NAME = 'ESTADO_ID' AND O.XTYPE = 'U' AND O.NAME LIKE 'EMISION%' AND O.NAME NOT LIKE '%CANCELACION%'")
            sql.AppendLine("                    ORDER BY CO.NAME")
            sql.AppendLine()
            sql.AppendLine("OPEN @cur")
            sql.AppendLine()
            sql.AppendLine("FETCH NEXT FROM @cur INTO @BOOK_NAME")
            sql.AppendLine("WHILE @@FETCH_STATUS = 0")
            sql.AppendLine("BEGIN")
            sql.AppendLine("            INSERT INTO #ESTADOS_INTEGRIDAD (ID,ESTADO_INTEGRIDAD,UUID) EXECUTE([FACTURAK].[dbo].[EFV_ESTADOSINTEGRIDAD] @BOOK_NAME,@FECHA_INICIAL,@FECHA_FINAL,@SQL) ")
            sql.AppendLine("    FETCH NEXT FROM @cur INTO @BOOK_NAME")
            sql.AppendLine("END")
            sql.AppendLine("CLOSE @cur")
            sql.AppendLine("                DEALLOCATE @cur")
            sql.AppendLine()
            sql.AppendLine("        INSERT INTO @TABLE_CHEQUEO (ID,EstadoSAT_Id,Cancelado_SAT)")
            sql.AppendLine("        SELECT ID,EstadoSAT_Id,Cancelado_SAT FROM [FACTURAK].[dbo].[Emision] H WHERE (H.ID IN (SELECT ID FROM #ESTADOS_INTEGRIDAD WHERE ESTADO_INTEGRIDAD IN ('0','5','4')))")
            sql.AppendLine()
            sql.AppendLine("    IF COALESCE(@TIPOS_CHEQUEO,'')=''")
            sql.AppendLine("    BEGIN")
            sql.AppendLine("        SET @SQL = 'INSERT INTO @TABLE_CHEQUEO (ID,EstadoSAT_Id,Cancelado_SAT) SELECT ID,EstadoSAT_Id,Cancelado_SAT FROM [FACTURAK].[dbo].[Emision] H WHERE 1=1 ' + @SQL")
            sql.AppendLine("        EXECUTE (@SQL)")
            sql.AppendLine()
            sql.AppendLine("    END")
            sql.AppendLine("        SELECT * FROM #ESTADOS_INTEGRIDAD ORDER BY UUID")
            sql.AppendLine()
            sql.AppendLine("SET ANSI_WARNINGS ON")

            Return sql.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The month's invoices of a book with their cancellations: Params holds the book's table, the
    ''' cancellations' table, the year and the month.
    ''' </summary>
    Private Function GetCheckComprobantesSQL(ByVal Params() As String) As String
        Dim sql As New StringBuilder
        sql.AppendLine(String.Format("DECLARE @ANIO INT = {0}", CInt(Params(2))))
        sql.AppendLine(String.Format("DECLARE @MES INT = {0}", CInt(Params(3))))
        sql.AppendLine(String.Format("SELECT H.*, C.* FROM [{0}] H LEFT JOIN [{1}] C ON C.UUID = H.UUID", Params(0), Params(1)))
        sql.AppendLine("WHERE YEAR(H.FECHA_EMISION) = @ANIO AND MONTH(H.FECHA_EMISION) = @MES")
        Return sql.ToString
    End Function

    Public Function GetComprobantesTable(ByVal FechaInicial As Date, ByVal FechaFinal As Date, ByVal Direccion As CLS_ComprobanteInfo.eCFDDirection) As DataTable
        Dim Query As String
        Dim QLibros As String = String.Empty
        Dim TablaLibro As String
        Dim TablasLibros As DataTable
        Dim Table As New DataTable
        Dim FechaIniAux As Date = FechaInicial
        Dim oMAESTRA As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Try
            Select Case Direccion
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                    Do While (FechaIniAux < FechaFinal)
                        QLibros = QLibros + String.Format("SELECT '{0}{1}{2}' AS NOMBRE_TABLA UNION ALL ", _
                            "EMISION", FechaIniAux.Year.ToString("00"), FechaIniAux.Month.ToString("00"))
                        FechaIniAux = FechaIniAux.AddMonths(1)
                    Loop
                    If QLibros = String.Empty Then Return Table
                    QLibros = QLibros.Substring(0, QLibros.Length - " UNION ALL ".Length)
                    Query = String.Format("{0}", QLibros)
                    TablasLibros = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                    If TablasLibros IsNot Nothing AndAlso TablasLibros.Rows.Count > 0 Then
                        Query = String.Empty
                        For Each row As DataRow In TablasLibros.Rows
                            TablaLibro = String.Format("V_CFDI{0}", row("NOMBRE_TABLA").ToString)
                            Query += String.Format("SELECT * FROM {0} WHERE FECHA_INGRESO BETWEEN '{1}' AND '{2}'", _
                                TablaLibro, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"))
                            Query += " UNION "
                        Next
                        Query = Query.Substring(0, Query.Length - 7)
                        Table = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                    End If
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                    TablaLibro = oMAESTRA.GetHeaderTableName("RECEPCION")
                    Query = String.Format("SELECT * FROM {0} WHERE FECHA_INGRESO BETWEEN '{1}' AND '{2}'", _
                        TablaLibro, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"))
                    Table = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                Case Else
            End Select

            Return Table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesTable(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable 'String
        Try
            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            Dim TablaLibro As String = oMAESTRA.GetHeaderTableName(Book_Name)
            Dim TablaRemision As String = oMAESTRA.GetHeaderTableName("REMISION")
            Dim sTablaDetalle As Object = String.Empty
            Dim TablaDetalle As String = String.Empty
            Dim vista As Object = String.Empty
            Dim Cond_NotaCredito As Object = String.Empty
            If Book_Name = "RECEPCION" Then 'Libro de Recepcion CFDI
                sTablaDetalle = oMAESTRA.GetHeaderTableName("DETALLE_RECEPCION")
                TablaDetalle = String.Format("AND LD.CFD_FACTURA_ID = {0}.FACTURA_ID", sTablaDetalle)
                vista = "EFV_CFDIRECEPCIONES"
                Dim oBALT As New CLS_TipoComprobanteBAL
                Dim oInfo As CLS_TipoComprobanteInfo = oBALT.GetTipoComprobanteByDescription("NOTA DE CREDITO")
                If oInfo IsNot Nothing Then
                    Cond_NotaCredito = String.Format("AND (H.TIPO_COMPROBANTE_ID <> {0}) ", oInfo.Id) 'QUITAMOS LAS NCS DE COMPRAS
                End If
            End If
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(String.Format("(SELECT * FROM {1} H INNER JOIN dbo.ESTADO E ON H.ESTADO_ID = E.ID LEFT JOIN {0} LD ON H.ID = LD.FACTURA_ID {2} WHERE MONTH(H.FECHA_EMISION) = {5} AND YEAR(H.FECHA_EMISION) = {4} {6}) UNION ALL " & _
                        "(SELECT * FROM {3} H INNER JOIN dbo.ESTADO E ON H.ESTADO_ID = E.ID LEFT JOIN {0} LD ON H.ID = LD.FACTURA_ID {2} WHERE MONTH(H.FECHA_EMISION) = {5} AND YEAR(H.FECHA_EMISION) = {4} {6})", _
                        vista, TablaLibro, TablaDetalle, TablaRemision, Anio.ToString, Mes.ToString, Cond_NotaCredito), ConnectionString)
            Return Table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesTable2(ByVal Book_Name As String, ByVal fini As String, ByVal ffin As String, ByVal usr As String) As DataTable 'String
        Try
            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            Dim TablaLibro As String = oMAESTRA.GetHeaderTableName(Book_Name)
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(String.Format("EXEC EFV_CFDIEMISION '{0}','{1}','{2}','{3}'", TablaLibro, Replace(fini, "'", "''"), Replace(ffin, "'", "''"), Replace(usr, "'", "''")), ConnectionString, 9999)
            Return Table
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Function UpdateValInterna(ByVal Book_Name As String, ByVal Id As Integer) As Boolean
        Dim Query As String
        Dim TablaLibro As String
        Try
            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            TablaLibro = oMAESTRA.GetHeaderTableName(Book_Name)
            Query = String.Format("UPDATE {0} SET UsaVal = 1 WHERE ID = {1} ", TablaLibro, Id)
            SqlHelper.ExecuteNonQuery(Query, ConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function UpdateSAP(ByVal Book_Name As String, ByVal UUID As String, ByVal DocSAP As String, ByVal MonSAP As String, ByVal ImporteSAP As String) As Boolean

        Dim Query As String
        Dim TablaLibro As String
        Try
            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            TablaLibro = oMAESTRA.GetHeaderTableName(Book_Name)

            Dim Importe As Decimal
            If ImporteSAP Is Nothing OrElse Not Decimal.TryParse(ImporteSAP.Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Importe) Then
                Return False
            End If

            Query = String.Format("UPDATE {0} SET UUID ='{1}',DocSAP ='{2}', MonSAP = '{3}',ImporteSAP = {4} WHERE UUID = '{1}' ", TablaLibro, Replace(UUID, "'", "''"), Replace(DocSAP, "'", "''"), Replace(MonSAP, "'", "''"), Importe.ToString(Globalization.CultureInfo.InvariantCulture))

            SqlHelper.ExecuteNonQuery(Query, ConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function UpdateComentario(ByVal Book_Name As String, ByVal Id As Integer, ByVal Comment As String) As Boolean
        Dim Query As String
        Dim TablaLibro As String
        Try
            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            TablaLibro = oMAESTRA.GetHeaderTableName(Book_Name)
            Query = String.Format("UPDATE {0} SET Observaciones = '{1}' WHERE ID = {2} ", TablaLibro, Replace(Comment, "'", "''"), Id)
            SqlHelper.ExecuteNonQuery(Query, ConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function UpdateReferencia(ByVal Book_Name As String, ByVal Id As Integer, ByVal Comment As String) As Boolean
        Dim Query As String
        Dim TablaLibro As String
        Try
            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            TablaLibro = oMAESTRA.GetHeaderTableName(Book_Name)
            Query = String.Format("UPDATE {0} SET Referencia = '{1}' WHERE ID = {2} ", TablaLibro, Replace(Comment, "'", "''"), Id)
            SqlHelper.ExecuteNonQuery(Query, ConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function GetComprobantesTableEx(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable 'String
        Dim TablaLibro As String
        Dim TablaCancelacion As String
        Dim Query As String
        Dim oMAESTRA As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Try
            TablaLibro = oMAESTRA.GetHeaderTableName(Book_Name)
            TablaCancelacion = oMAESTRA.GetHeaderTableName("CANCELACIONES")
            If TablaCancelacion = String.Empty Then
                Query = String.Format("sp_Tabla_Emision_CancelacionesEx '{0}',{1},{2}", TablaLibro, Anio.ToString, Mes.ToString)
            Else
                Dim params() As String = {TablaLibro, TablaCancelacion, Anio.ToString, Mes.ToString}
                Query = GetCheckComprobantesSQL(params)

            End If

            Dim Table As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Return Table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesEmitidosByMesTable(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable 'String
        Dim TablaLibro As String
        Dim Query As String
        Try
            TablaLibro = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName("EMISION" & Format(Anio, "0000") & Format(Mes, "00"))
            'Recuperamos los comprobantes de ventas que tenemos almacenado
            Query = String.Format("SELECT * FROM {0} WHERE ISCOMPLEMENTO <> 1", TablaLibro)
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Return Table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesCanceladosTable() As DataTable
        Try
#Region "Comprobar Filtros"
            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            Dim TodosLosUsuarios As Boolean = False
            Dim TablaSucursales As String = oMAESTRA.GetHeaderTableName("SUCURSALES")
            If String.IsNullOrEmpty(TablaSucursales) Then
            Else
                Dim oCn As New CLS_UserSucursalBAL()
                If oCn.GetUserSucursal("CONTABILIDAD").Count > 0 Then
                    TodosLosUsuarios = True
                End If
            End If
            Dim isCONTABILIDAD As Boolean = False
            Dim TablaSeries As String = oMAESTRA.GetHeaderTableName("SERIES")
            If String.IsNullOrEmpty(TablaSeries) Then
            Else
                Dim oCn As New CLS_UserSerieBAL()
                If oCn.GetUserSerie("CONTABILIDAD").Count > 0 Then
                    isCONTABILIDAD = True
                End If
            End If
#End Region

            Dim Query As String

            Dim TablaLibro As String
            Dim Table As DataTable

            Dim Tablas As DataTable

            Query = String.Format("{0}", "EMISION")
            Tablas = SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Query = String.Empty
            Dim CondicionesSerie As String = ""

            Dim filas As Integer = Tablas.Rows.Count
            Dim contador As Integer = 1

            Dim idSerie As Integer
            For Each row As DataRow In Tablas.Rows
                idSerie = row("ID")
                TablaLibro = oMAESTRA.GetHeaderTableName(idSerie)
                If isCONTABILIDAD Then
                    If TodosLosUsuarios Then
                        Query &= String.Format("SELECT *, '{0}' AS BOOK_NAME FROM {0} WHERE ESTADO_ID =38 AND (SERIE IN (SELECT SERIE FROM {1}) OR ( ALTA = '{2}' AND ESTADO_ID = 38) ) ", TablaLibro, TablaSeries, [GLOBAL].gUsuario.Login, TablaSucursales)
                    Else
                        Query &= String.Format("SELECT *, '{0}' AS BOOK_NAME  FROM {0} WHERE ESTADO_ID =38 AND (SERIE IN (SELECT SERIE FROM {1}) OR ( ALTA = '{2}' AND ESTADO_ID = 38) ) ", TablaLibro, TablaSeries, [GLOBAL].gUsuario.Login)
                    End If
                Else
                    If TodosLosUsuarios Then
                        Query &= String.Format("SELECT *, '{0}' AS BOOK_NAME FROM {0} WHERE ESTADO_ID =38 AND (ALTA  = '{2}') ", TablaLibro, TablaSucursales, [GLOBAL].gUsuario.Login)
                    Else
                        Query &= String.Format("SELECT *, '{0}'AS BOOK_NAME FROM {0}  WHERE ESTADO_ID =38 ", TablaLibro)
                    End If
                End If

                'Se necesita una union por cada libro
                Query = Query & IIf(filas > contador, String.Format(" {0}{1} ", "UNION ALL", CondicionesSerie), String.Empty)
                contador = contador + 1

            Next
            Table = SqlHelper.ExecuteDatatable(Query, ConnectionString, 999)
            Return Table
        Catch ex As Exception
            Dim msg As String = String.Format("Se presento el siguiente error {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    Public Function GetComprobantesCanceladosTableSS() As DataTable
        Dim Query As String = Nothing
        Dim Table As DataTable = Nothing
        Try
#Region "Comprobar Filtros"
            Dim oMAESTRA As New CLS_MAESTRA
            oMAESTRA.ConnectionString = ConnectionString
            Dim TodosLosUsuarios As Boolean = False
            Dim TablaSucursales As String = oMAESTRA.GetHeaderTableName("SUCURSALES")
            If String.IsNullOrEmpty(TablaSucursales) Then
            Else
                Dim oCn As New CLS_UserSucursalBAL()
                If oCn.GetUserSucursal("CONTABILIDAD").Count > 0 Then
                    TodosLosUsuarios = True
                End If
            End If
            Dim isCONTABILIDAD As Boolean = False
            Dim TablaSeries As String = oMAESTRA.GetHeaderTableName("SERIES")
            If String.IsNullOrEmpty(TablaSeries) Then
            Else
                Dim oCn As New CLS_UserSerieBAL()
                If oCn.GetUserSerie("CONTABILIDAD").Count > 0 Then
                    isCONTABILIDAD = True
                End If
            End If
#End Region

            Dim TablaLibro As String

            Dim Tablas As DataTable

            Query = String.Format("{0}", "EMISION")
            Tablas = ExecuteDatatable(Query, Nothing, Nothing)
            Query = String.Empty
            Dim CondicionesSerie As String = ""

            Dim filas As Integer = Tablas.Rows.Count
            Dim contador As Integer = 1

            Dim idSerie As Integer
            Dim SeriesLibros As String = String.Empty
            For Each row As DataRow In Tablas.Rows
                idSerie = row("ID")
                TablaLibro = oMAESTRA.GetHeaderTableName(idSerie)
                If SeriesLibros = String.Empty Then
                    SeriesLibros = String.Format("SELECT [ID] FROM [FACTURAK].[dbo].[SERIE] WITH (NOLOCK) WHERE [ID] = '{0}'", TablaLibro)
                Else
                    SeriesLibros = String.Format("{0} OR [ID] = '{1}' ", SeriesLibros, TablaLibro)
                End If
            Next

            Query = "SELECT DISTINCT H.*, T.Confidencial, T.VersionCFDI "
            Query += "FROM ( "
            Query += "SELECT C.ID, C.SERIE, C.NOFACTURA, C.UUID, C.FECHA_EMISION, "
            Query += "C.IMPORTE, C.RFC_RECEPTOR, C.NOMBRE_RECEPTOR, C.ESTADO_ID, "
            Query += "C.ESTADO_SAT_ID, 'CANCELACIONES' AS BOOK_NAME "
            Query += "FROM [FACTURAK].[dbo].[CANCELACIONES] C WITH (NOLOCK) "
            Query += "WHERE C.SERIE IN (SELECT SERIE FROM [FACTURAK].[dbo].[SERIE] WITH (NOLOCK) "
            Query += "WHERE [ID] IN ( "
            Query += SeriesLibros
            Query += ")) "
            Query += "AND ESTADO_ID = 38 "
            Query += "UNION ALL "
            Query += "SELECT E.ID, E.SERIE, E.NOFACTURA, E.UUID, E.FECHA_EMISION, "
            Query += "E.IMPORTE, E.RFC_RECEPTOR, E.NOMBRE_RECEPTOR, E.ESTADO_ID, "
            Query += "E.ESTADO_SAT_ID, 'EMISION' AS BOOK_NAME "
            Query += "FROM [FACTURAK].[dbo].[Emision] E WITH (NOLOCK) "
            Query += "WHERE E.ESTADO_ID = 38 "
            If TodosLosUsuarios Then
                Query = Query & "AND E.SERIE IN (SELECT SERIE FROM [FACTURAK].[dbo].[SERIE] WITH (NOLOCK)) " & String.Format("AND ALTA IN (SELECT LOGIN FROM {0} WHERE LOGIN = '{1}' ", TablaSucursales, [GLOBAL].gUsuario.Login) & ") "
            Else
                Query += "AND E.SERIE IN (SELECT SERIE FROM [FACTURAK].[dbo].[SERIE] WITH (NOLOCK)) "
            End If
            Query += "UNION ALL SELECT R.ID, R.SERIE, R.NOFACTURA, R.UUID, R.FECHA_EMISION, R.IMPORTE, R.RFC_RECEPTOR, R.NOMBRE_RECEPTOR, R.ESTADO_ID, R.ESTADO_SAT_ID, 'REMISION' AS BOOK_NAME "
            Query += "FROM [FACTURAK].[dbo].[Remision] R WITH (NOLOCK) WHERE R.ESTADO_ID = 38 "
            If TodosLosUsuarios Then
                Query = Query & "AND R.SERIE IN (SELECT SERIE FROM [FACTURAK].[dbo].[SERIE] WITH (NOLOCK) WHERE 1 = 1) " & String.Format("AND ALTA IN (SELECT LOGIN FROM {0} WHERE LOGIN = '{1}' ", TablaSucursales, [GLOBAL].gUsuario.Login) & ") "
            Else
                Query += "AND R.SERIE IN (SELECT SERIE FROM [FACTURAK].[dbo].[SERIE] WITH (NOLOCK) WHERE 1 = 1) "
            End If
            Query += " "
            Query += "AND ESTADO_ID = 38 "
            Query += "UNION ALL "
            Query += " "
            Query += "SELECT L.* FROM "
            Query += "( "

            'Comprobamos si los emisores son de contabilidad
            'si lo son se deben consultar todos los registros 
            'si no lo son solo se deben consultar los registros
            'para los que el usuario en turno es el dueño
            Dim Columnas As String
            For Each row As DataRow In Tablas.Rows
                idSerie = row("ID")
                TablaLibro = oMAESTRA.GetHeaderTableName(idSerie)
                Columnas = "ID, SERIE, NOFACTURA, UUID, FECHA_EMISION, IMPORTE, RFC_RECEPTOR, NOMBRE_RECEPTOR, ESTADO_ID, ESTADO_SAT_ID"
                If isCONTABILIDAD Then
                    Query += String.Format("SELECT {1}, '{0}' AS BOOK_NAME FROM {0} WITH (NOLOCK) WHERE ESTADO_ID = 38 AND (SERIE IN (SELECT SERIE FROM {2}) OR ALTA = '{3}') ", TablaLibro, Columnas, TablaSeries, [GLOBAL].gUsuario.Login)
                Else
                    Query += String.Format("SELECT {1}, '{0}' AS BOOK_NAME FROM {0} WITH (NOLOCK) WHERE ESTADO_ID = 38 ", TablaLibro, Columnas)
                End If
                'Se necesita una union por cada libro
                Query = Query & IIf(filas > contador, String.Format(" {0} {1} ", "UNION ALL", CondicionesSerie), String.Empty)
                contador = contador + 1
            Next
            Query += ") L "
            Query += ") H LEFT JOIN [FACTURAK].[dbo].CAT_TIPO_SERIE T WITH (NOLOCK) ON H.SERIE = T.Serie ORDER BY H.NOMBRE_RECEPTOR, H.SERIE, H.NOFACTURA"

            Try
                Table = ExecuteDatatable(Query, Nothing, Nothing)
            Catch ex As Exception
                Throw
            End Try

            Return Table
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetCFDIsCanceladosPdtesSATTable() As DataTable


        Try
            Dim Query As String = String.Format("{0}", "EMISION")
            'Recuperamos los comprobantes de ventas que tenemos almacenado

            Dim Tablas As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)

            Query = String.Empty
            Dim CondicionesSerie As String = ""
            Dim filas As Integer = Tablas.Rows.Count
            Dim contador As Integer = 1

            For Each row As DataRow In Tablas.Rows
                Dim idSerie As Integer = row("ID")
                Dim TablaLibro As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(idSerie)
                'Se necesita una union por cada libro
                Query &= String.Format("SELECT *,'{0}' AS BOOK_NAME FROM {0} WHERE ESTADO_SAT_ID IN (50,68,69) ", TablaLibro)
                Query = Query & IIf(filas > contador, String.Format(" {0}{1} ", "UNION ALL", CondicionesSerie), String.Empty)
                contador = contador + 1
            Next
            Return SqlHelper.ExecuteDatatable(Query, ConnectionString, 999)
        Catch ex As Exception
            Dim msg As String = String.Format("Se presento el siguiente error {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function
End Class
