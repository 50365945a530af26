Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject
    ' Constants this class reads whose declarations the first commit lacks. Messages, the union of the books' queries,
    ' the folio table the queries name, the text columns' type, the books of the users' series and branches and the
    ' book database's connection hold the values their uses need; the ones still holding their own name (queries and
    ' their parts, books, columns) stand nowhere in the repository (README, eFacturasCore).
    Private Const ADD_WHERE As String = "ADD_WHERE"
    Private Const BID_REPLACE As String = "BID_REPLACE"
    Private Const Book_CFDIRemitenteDestinatario As String = "Book_CFDIRemitenteDestinatario"
    Private Const Book_CadenaCFDIMD5 As String = "Book_CadenaCFDIMD5"
    Private Const Book_Comprobante As String = "Book_Comprobante"
    Private Const Book_ComprobanteDRFacturaOrigen As String = "Book_ComprobanteDRFacturaOrigen"
    Private Const Book_ComprobanteDRFacturaRelacionada As String = "Book_ComprobanteDRFacturaRelacionada"
    Private Const Book_ComprobanteDocumentosRelacionados As String = "Book_ComprobanteDocumentosRelacionados"
    Private Const Book_ComprobantePagos As String = "Book_ComprobantePagos"
    Private Const COMPROBANTE_DETALLE_BASE As String = "COMPROBANTE_DETALLE_BASE"
    Private Const COMPROBANTE_DETALLE_FILTRO_SERIE As String = "COMPROBANTE_DETALLE_FILTRO_SERIE"
    Private Const COMPROBANTE_DETALLE_FILTRO_SERIE_ENLAZADO As String = "COMPROBANTE_DETALLE_FILTRO_SERIE_ENLAZADO"
    Private Const COMPROBANTE_DETALLE_FILTRO_SUCURSAL_ENLAZADO As String = "COMPROBANTE_DETALLE_FILTRO_SUCURSAL_ENLAZADO"
    Private Const COMPROBANTE_FILTRO_ENLAZADO_BOOK As String = "COMPROBANTE_FILTRO_ENLAZADO_BOOK"
    Private Shared ReadOnly Property CONN_STRING_BOOK As String
        Get
            Return LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK
        End Get
    End Property
    Private Const CREATE_JOIN As String = "CREATE_JOIN"
    Private Const CREATE_JOIN_ON As String = "CREATE_JOIN_ON"
    Private Const DELETE_FROM_MINETRA_CURRENTBOOKS As String = "DELETE_FROM_MINETRA_CURRENTBOOKS"
    Private Const GET_BOOKS As String = "GET_BOOKS"
    Private Const GET_EXISTING_CFD_BOOK As String = "GET_EXISTING_CFD_BOOK"
    Private Const JOIN_COLUMN_FOR_DETAIL As String = "JOIN_COLUMN_FOR_DETAIL"
    Private Const JOIN_NEXT_TABLE As String = "JOIN_NEXT_TABLE"
    Private Const JOIN_QUERY_FOR_DETAILS_BY_PERIOD As String = "JOIN_QUERY_FOR_DETAILS_BY_PERIOD"
    Private Const JOIN_QUERY_FOR_DETAILS_BY_USED As String = "JOIN_QUERY_FOR_DETAILS_BY_USED"
    Private Const LIBROS_REPLACE As String = "LIBROS_REPLACE"
    Private Const MINETRA_CURRENTBOOKS_TABLENAME As String = "MINETRA_CURRENTBOOKS_TABLENAME"
    Private Const MgsWhere_OP_ID As String = "MgsWhere_OP_ID"
    Private Const MsgAnd_FolioNumber As String = "MsgAnd_FolioNumber"
    Private Const MsgAnd_Serie As String = "MsgAnd_Serie"
    Private Const MsgErrorGeneral As String = "No se pudo obtener el comprobante: {0}"
    Private Const MsgErrorGeneralByUUID As String = "No se pudo obtener el comprobante por su UUID: {0}"
    Private Const MsgErrorGeneralFindById As String = "No se pudo obtener el comprobante por su Id: {0}"
    Private Const MsgErrorGeneralFindById_Date As String = "No se pudo obtener el comprobante por su fecha: {0}"
    Private Const MsgErrorGeneral_NoControl As String = "No se pudo obtener el comprobante por su número de control: {0}"
    Private Const MsgErrorGeneral_OPID As String = "No se pudo obtener el comprobante de la operación: {0}"
    Private Const MsgErrorTableNoExists As String = "No existe la tabla del libro {0}"
    Private Const MsgGetAllBooks As String = "MsgGetAllBooks"
    Private Const MsgGetAllBooksByDate As String = "MsgGetAllBooksByDate"
    Private Const MsgGetComprobanteByIdFiscal As String = "MsgGetComprobanteByIdFiscal"
    Private Const MsgGetComprobanteBySerieFolio As String = "MsgGetComprobanteBySerieFolio"
    Private Const MsgGetComprobanteMasterByDate As String = "MsgGetComprobanteMasterByDate"
    Private Const MsgGetComprobante_By_Folio As String = "MsgGetComprobante_By_Folio"
    Private Const MsgGetComprobante_By_Folio_Concentrador As String = "MsgGetComprobante_By_Folio_Concentrador"
    Private Const MsgGetComprobante_By_UUID As String = "MsgGetComprobante_By_UUID"
    Private Const MsgGetComprobante_By_UUID_Books As String = "MsgGetComprobante_By_UUID_Books"
    Private Const MsgParametroFolioNumberNoNull As String = "El número de folio del comprobante es obligatorio"
    Private Const MsgParametroNoControlNull As String = "El número de control del comprobante es obligatorio"
    Private Const MsgSelectComprobante As String = "MsgSelectComprobante"
    Private Const MsgSelectComprobanteSerieFolio As String = "MsgSelectComprobanteSerieFolio"
    Private Const MsgUnionAll As String = "UNION ALL"
    Private Const MsgWhere_N_Control As String = "MsgWhere_N_Control"
    Private Const MsgWhere_UUID As String = "MsgWhere_UUID"
    Private Const NFE_COLUMN_BOOKID As String = "NFE_COLUMN_BOOKID"
    Private Const QUERY_GET_DESCRIPTION As String = "QUERY_GET_DESCRIPTION"
    Private Const QUERY_SELECT_HEADER_ALL_AND_JOIN As String = "QUERY_SELECT_HEADER_ALL_AND_JOIN"
    Private Const QUERY_SELECT_HEADER_ALL_BY_DATE As String = "QUERY_SELECT_HEADER_ALL_BY_DATE"
    Private Const QUERY_SELECT_HEADER_BY_DATE As String = "QUERY_SELECT_HEADER_BY_DATE"
    Private Const QUERY_SELECT_HEADER_BY_PERIOD As String = "QUERY_SELECT_HEADER_BY_PERIOD"
    Private Const QUERY_SELECT_HEADER_BY_SENT_PERIOD As String = "QUERY_SELECT_HEADER_BY_SENT_PERIOD"
    Private Const QUERY_SELECT_TABLES_BY_PERIOD As String = "QUERY_SELECT_TABLES_BY_PERIOD"
    Private Const QueryComprobanteCadenaModeloBook2 As String = "QueryComprobanteCadenaModeloBook2"
    Private Const SELECT_ALL As String = "SELECT_ALL"
    Private Const SERIES_BOOKNAME As String = DataLayer.CLS_UserSerieDAO.m_BookNamePrefix
    Private Const SQLQUERY_GetCOMPFieldsList As String = "SQLQUERY_GetCOMPFieldsList"
    Private Const SQLQUERY_GetCOMPFieldsListByDateRange As String = "SQLQUERY_GetCOMPFieldsListByDateRange"
    Private Const SQLQUERY_GetCOMPFromChuck As String = "SQLQUERY_GetCOMPFromChuck"
    Private Const SQLQUERY_GetCOMPFromSerieAndFolio As String = "SQLQUERY_GetCOMPFromSerieAndFolio"
    Private Const SQLQUERY_GetCOMPFromUUID As String = "SQLQUERY_GetCOMPFromUUID"
    Private Const SQLQUERY_GetComprobanteByBookIdNumDoc As String = "SQLQUERY_GetComprobanteByBookIdNumDoc"
    Private Const SQL_Text As String = " VARCHAR(MAX)"
    Private Const SUCURSALES_BOOKNAME As String = DataLayer.CLS_UserSucursalDAO.m_BookNamePrefix
    Private Const TBL_CFDi_FACTURAK As String = "TBL_CFDi_FACTURAK"
    Private Const TableName_ComprobanteConceptos As String = "TableName_ComprobanteConceptos"
    Private Const TableName_ComprobanteDoctoRelacionado As String = "TableName_ComprobanteDoctoRelacionado"
    Private Const TipoComprobante_Ingreso As String = "TipoComprobante_Ingreso"
    Private Const cFieldBookID As String = "cFieldBookID"
    Private Const cRFCEmisorId As String = "cRFCEmisorId"
    Private Const cTipoComprobanteId As String = "cTipoComprobanteId"
    Private Const gBook As String = "gBook"
    Private Const gFieldTableID As String = "gFieldTableID"
    Private Const gNameFolioTable As String = "NSF042_FOLIO"
    Private Const gSQLOrderBy As String = "gSQLOrderBy"
    Private Const gSQLSeparateQuery As String = "gSQLSeparateQuery"
    Private Const sqlcons9 As String = "sqlcons9"





#Region "Metodos Comprobantes Emitidos"


    ''' <summary>
    ''' Devuelve la tabla de Comprobantes Emitidos (SS).
    ''' </summary>
    Public Function GetComprobantesEmitidosWithOperationTablePE(ByVal FieldOperation As String) As DataTable

        Dim sqlQuery As New StringBuilder
        Dim TableName As String
        Dim NumberOfTables As Integer
        Dim Command As String
        Dim EmpleadoID As Integer

        Try
            Dim PolizasDAO As New CLS_MAESTRA
            PolizasDAO.ConnectionString = Me.ConnectionString
            Dim EbookTableName As String = ""


            Dim ValidateUserEbooks As Boolean = False
            If Not String.IsNullOrEmpty(EbookTableName) Then
                If (New CLS_UserSucursalBAL).GetUserSucursal(LORVAVEX.EVRERA.GLOBAL.gUsuario.Id).Count > 0 Then
                    ValidateUserEbooks = True
                End If
            End If

            Dim EbookSerieTableName As String = PolizasDAO.GetHeaderTableName(3)
            Dim ValidateUserEbooksSerie As Boolean = False
            If Not String.IsNullOrEmpty(EbookSerieTableName) Then
                If (New CLS_UserSerieBAL).GetUserSerie(LORVAVEX.EVRERA.GLOBAL.gUsuario.Id).Count > 0 Then
                    ValidateUserEbooksSerie = True
                End If
            End If

            sqlQuery.Append(String.Format("SELECT * from [NSF042_FOLIO] ", gNameFolioTable))

            Dim TablesWithComprobantes As DataTable = ExecuteDatatable(sqlQuery.ToString(), Nothing, Nothing)


            sqlQuery.Clear()

            NumberOfTables = TablesWithComprobantes.Rows.Count

            Dim ContTable As Integer = 1

            Dim EbookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            Dim BookID As String = String.Empty

            EbookInfo = (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book).GetBook(gBook)
            If Not EbookInfo Is Nothing Then
                BookID = String.Format(" AND BookID = {0}", EbookInfo.Id)
            End If


            Dim EbookHeaderTableName As String = PolizasDAO.GetHeaderTableName(1)


            Command = String.Format("SELECT [BookLine] from {0} ", EbookHeaderTableName)
            Dim UnionCommand As String = ""

            For Each TableRow As DataRow In TablesWithComprobantes.Rows
                EmpleadoID = CInt(TableRow(cFieldBookID))
                TableName = PolizasDAO.GetHeaderTableName(EmpleadoID)
                If UnionCommand = String.Empty Then
                    If ValidateUserEbooks Then
                        UnionCommand = String.Format("SELECT [dbo].[clientId] from {0} INNER JOIN {1} ON {1}.Id = {0}.Id AND UserId = {2} {3} ", TableName, EbookTableName, LORVAVEX.EVRERA.GLOBAL.gUsuario.Id, Command)
                    Else
                        UnionCommand = String.Format("SELECT [dbo].[clientId] from {0} {1}", TableName, Command)
                    End If
                Else
                    If ValidateUserEbooks Then
                        UnionCommand = String.Format("{0} UNION SELECT [dbo].[clientId] from {1} INNER JOIN {2} ON {2}.Id = {1}.Id AND UserId = {3} {4} ", UnionCommand, TableName, EbookTableName, LORVAVEX.EVRERA.GLOBAL.gUsuario.Id, Command)
                    Else
                        UnionCommand = String.Format("{0} UNION SELECT [dbo].[clientId] from {1} {2}", UnionCommand, TableName, Command)
                    End If

                End If

            Next

            sqlQuery.Append("SELECT DISTINCT ")
            sqlQuery.Append("NSF005.RFCCliente, ")
            sqlQuery.Append("NSF005.NombreCliente, ")
            sqlQuery.Append("NSF005.ClaveCliente, ")
            sqlQuery.Append("NSF005.Base1 as Base ")
            sqlQuery.Append("FROM LORVAVEX.NSF005_CLIENTES AS NSF005 ")
            sqlQuery.Append("INNER JOIN NSF113_MEMBERSHIP_USER_RFCs ON NSF113_MEMBERSHIP_USER_RFCs.RFC = NSF005.RFCCliente  ")
            sqlQuery.Append(String.Format("WHERE NSF005.RFCCliente IN ({0}) ", UnionCommand))
            sqlQuery.Append("ORDER BY NSF005.Base1, NSF005.RFCCliente ")

            Return ExecuteDatatable(sqlQuery.ToString(), Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Devuelve la tabla de Comprobantes Emitidos por RFC Cliente.
    ''' </summary>
    ''' <param name="ClientRFC">RFC del Cliente.</param>
    Public Function GetComprobantesEmitidosTable(ByVal ClientRFC As String) As DataTable
        Try
            Dim sqlQuery As String = String.Format("SELECT * from [NSF042_FOLIO] ", gNameFolioTable)

            Dim TablesWithComprobantes As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            sqlQuery = ""

            Dim SeparatorText As String = ""

            Dim NumberOfTables As Integer = TablesWithComprobantes.Rows.Count

            Dim ContTable As Integer = 1

            For Each TableRow As DataRow In TablesWithComprobantes.Rows
                Dim EmpleadoID As Integer = CInt(TableRow(cFieldBookID))
                Dim strTableID As String = TableRow(gFieldTableID).ToString.Trim

                sqlQuery = sqlQuery & String.Format("SELECT vw_ComprobantesEmitidos{0}.*, NSF005_CLIENTES.NombreCliente FROM vw_ComprobantesEmitidos{0} INNER JOIN [LORVAVEX].[NSF005_CLIENTES] ON NSF005_CLIENTES.RFCCliente = vw_ComprobantesEmitidos{0}.clientId WHERE [vw_ComprobantesEmitidos{0}].clientId = '{1}' ", strTableID, Replace(ClientRFC, "'", "''"))

                sqlQuery = sqlQuery & IIf(NumberOfTables > ContTable, String.Format("{0} ", gSQLSeparateQuery, SeparatorText), String.Empty)
                ContTable += 1
            Next
            sqlQuery = sqlQuery & gSQLSeparateQuery & " " & gSQLOrderBy

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Devuelve la tabla de Comprobantes Emitidos.
    ''' </summary>
    Public Function GetComprobantesEmitidos33Table(ByVal ClientRFC As String, ByVal EbookDataBase As String) As DataTable
        Try
            Dim DbName As String = ""
            If gGeneralConfig.IdSINFProject = 0 Then
                DbName = PROCNASA.GLOBAL.CONFIG.DbSystem
            Else
                DbName = EbookDataBase
            End If

            Dim sqlQuery As String = String.Format("SELECT * from [NSF042_FOLIO] ", gNameFolioTable)

            Dim TablesWithComprobantes As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            sqlQuery = ""

            Dim NumberOfTables As Integer = TablesWithComprobantes.Rows.Count

            Dim ContTable As Integer = 1

            For Each TableRow As DataRow In TablesWithComprobantes.Rows
                Dim EmpleadoID As Integer = CInt(TableRow(cFieldBookID))
                Dim strTableID As String = TableRow(gFieldTableID).ToString.Trim
                Dim TableNameCfd = String.Format(",[{0}].[clientName] AS clientName ", New CLS_MAESTRA().GetHeaderTableName(cRFCEmisorId))
                Dim TableName As String = String.Format(",[{0}].[idInDataBase] AS IdBase ", DbName)
                Dim TableUUID As String = String.Format(",[{0}].[uuid] AS uuid ", "NSF054_RFCEmisores")
                Dim TableCVE As String = String.Format(",[{0}].[claveCliente]  AS CveCliente ", "NSF005_CLIENTES")
                sqlQuery = sqlQuery & String.Format("SELECT  vw_ComprobantesEmitidos33{0}.*{2}{3}{4}{5} FROM vw_ComprobantesEmitidos33{0} INNER JOIN [NSF005_CLIENTES] ON [vw_ComprobantesEmitidos33{0}].ClientId = [NSF005_CLIENTES].[RFCCliente] WHERE [vw_ComprobantesEmitidos33{0}].clientId = '{1}' ", strTableID, Replace(ClientRFC, "'", "''"), TableName, TableCVE, TableNameCfd, TableUUID)
                sqlQuery = sqlQuery & IIf(NumberOfTables > ContTable, String.Format("{0} ", gSQLSeparateQuery), String.Empty)
                ContTable += 1
            Next
            sqlQuery = sqlQuery & gSQLSeparateQuery & " " & gSQLOrderBy

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Devuelve la tabla de Comprobantes Emitidos.
    ''' </summary>
    Public Function GetComprobantesEmitidos33Table(ByVal ClientRFC As String, ByVal EbookDataBase As String, ByVal TipoOperacion As TipoOperacion, Optional ByVal Filtro As String = "") As DataTable
        Try
            Dim DbName As String = ""
            If gGeneralConfig.IdSINFProject = 0 Then
                DbName = PROCNASA.GLOBAL.CONFIG.DbSystem
            Else
                DbName = EbookDataBase
            End If


            Dim sqlQuery As String = String.Format("SELECT * from [NSF042_FOLIO] ", gNameFolioTable)

            Dim TablesWithComprobantes As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            sqlQuery = ""

            Dim NumberOfTables As Integer = TablesWithComprobantes.Rows.Count

            Dim ContTable As Integer = 1

            Dim SQLSearch As String = ""
            If Not IsNothing(TipoOperacion) Then
                SQLSearch = String.Format(" AND [{0}].[tipoOperacion] = {1}", New CLS_MAESTRA().GetHeaderTableName(cTipoComprobanteId), CInt(TipoOperacion))
            End If

            If Not String.IsNullOrEmpty(Filtro) Then
                SQLSearch = String.Format(" {0} {1}", Filtro, SQLSearch)
            End If

            For Each TableRow As DataRow In TablesWithComprobantes.Rows
                Dim EmpleadoID As Integer = CInt(TableRow(cFieldBookID))
                Dim strTableID As String = TableRow(gFieldTableID).ToString.Trim

                Dim TableCFD As String = String.Format(",[{0}].[clientName] AS clientName ", New CLS_MAESTRA().GetHeaderTableName(cRFCEmisorId))
                Dim TableName As String = String.Format(",[{0}].[idInDataBase] AS IdBase ", DbName)
                Dim TableCVE As String = String.Format(",[{0}].[claveCliente]     AS CveCliente ", "NSF005_CLIENTES")
                Dim TableUUID As String = String.Format(",[{0}].[uuid]    AS uuid ", "NSF054_RFCEmisores")

                sqlQuery = sqlQuery & String.Format("SELECT  vw_ComprobantesEmitidos33{0}.*{2}{3}{4}{6} FROM vw_ComprobantesEmitidos33{0} INNER JOIN [NSF005_CLIENTES] ON [vw_ComprobantesEmitidos33{0}].ClientId = [NSF005_CLIENTES].[RFCCliente] WHERE [vw_ComprobantesEmitidos33{0}].clientId = '{1}' {5}", strTableID, Replace(ClientRFC, "'", "''"), TableName, TableCVE, TableCFD, SQLSearch, TableUUID)
                sqlQuery = sqlQuery & IIf(NumberOfTables > ContTable, String.Format("{0} ", gSQLSeparateQuery), String.Empty)
                ContTable += 1
            Next
            sqlQuery = sqlQuery & gSQLSeparateQuery & " " & gSQLOrderBy

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Devuelve la tabla de Comprobantes Emitidos por Fecha.
    ''' </summary>
    Public Function GetComprobantesEmitidosByFecha(ByVal Fecha As Date) As DataTable
        Try
            Dim sqlQuery As String = String.Format("SELECT * from [NSF042_FOLIO] ", gNameFolioTable)

            Dim TablesWithComprobantes As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            sqlQuery = ""

            Dim SeparatorText As String = ""

            Dim NumberOfTables As Integer = TablesWithComprobantes.Rows.Count

            Dim ContTable As Integer = 1

            Dim newDate As Date = Fecha.AddHours(-1 * Fecha.Hour)
            Dim DateFrom As Date = newDate.AddMinutes(-1 * newDate.Minute)
            DateFrom = DateFrom.AddSeconds(-1 * DateFrom.Second)
            DateFrom = DateFrom.AddMilliseconds(-1 * DateFrom.Millisecond)

            Dim DateTo As Date = DateFrom.AddHours(23)
            DateTo = DateTo.AddMinutes(59)
            DateTo = DateTo.AddSeconds(59)
            DateTo = DateTo.AddMilliseconds(999)

            Dim DateFromClause As String = DateFrom.Year.ToString & "-" & DateFrom.Month.ToString & "-" & DateFrom.Day.ToString & " " & DateFrom.Hour.ToString & ":" & DateFrom.Minute.ToString & ":" & DateFrom.Second.ToString & "." & DateFrom.Millisecond.ToString
            Dim DateToClause As String = DateTo.Year.ToString & "-" & DateTo.Month.ToString & "-" & DateTo.Day.ToString & " " & DateTo.Hour.ToString & ":" & DateTo.Minute.ToString & ":" & DateTo.Second.ToString & "." & DateTo.Millisecond.ToString

            For Each TableRow As DataRow In TablesWithComprobantes.Rows
                Dim EmpleadoID As Integer = CInt(TableRow(cFieldBookID))
                Dim strTableID As String = TableRow(gFieldTableID).ToString.Trim

                sqlQuery = sqlQuery & String.Format("SELECT vw_ComprobantesEmitidos{0}.*, NSF005_CLIENTES.NombreCliente FROM vw_ComprobantesEmitidos{0} INNER JOIN [LORVAVEX].[NSF005_CLIENTES] ON NSF005_CLIENTES.RFCCliente = vw_ComprobantesEmitidos{0}.clientId WHERE [vw_ComprobantesEmitidos{0}].invoiceDate BETWEEN '{1}' AND '{2}' ", strTableID, DateFromClause, DateToClause)
                sqlQuery = sqlQuery & IIf(NumberOfTables > ContTable, String.Format("{0} ", gSQLSeparateQuery, SeparatorText), String.Empty)
                ContTable += 1
            Next
            sqlQuery = sqlQuery & gSQLSeparateQuery & " " & gSQLOrderBy

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Devuelve la tabla de Comprobantes Emitidos por ClaveCliente.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByClaveCliente(ByVal ClaveCliente As String) As DataTable
        Try
            Dim sqlQuery As String = String.Format("SELECT * from [NSF042_FOLIO] ", gNameFolioTable)

            Dim TablesWithComprobantes As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            sqlQuery = ""

            Dim SeparatorText As String = ""

            Dim NumberOfTables As Integer = TablesWithComprobantes.Rows.Count

            Dim ContTable As Integer = 1

            For Each TableRow As DataRow In TablesWithComprobantes.Rows
                Dim EmpleadoID As Integer = CInt(TableRow(cFieldBookID))
                Dim strTableID As String = TableRow(gFieldTableID).ToString.Trim

                sqlQuery = sqlQuery & String.Format("SELECT vw_ComprobantesEmitidos{0}.*, NSF005_CLIENTES.NombreCliente FROM vw_ComprobantesEmitidos{0} INNER JOIN [LORVAVEX].[NSF005_CLIENTES] ON NSF005_CLIENTES.RFCCliente = vw_ComprobantesEmitidos{0}.clientId AND NSF005_CLIENTES.ClaveCliente = '{1}' ", strTableID, Replace(ClaveCliente, "'", "''"))
                sqlQuery = sqlQuery & IIf(NumberOfTables > ContTable, String.Format("{0} ", gSQLSeparateQuery, SeparatorText), String.Empty)
                ContTable += 1
            Next
            sqlQuery = sqlQuery & gSQLSeparateQuery & " " & gSQLOrderBy

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Devuelve la tabla de Comprobantes Emitidos por ClaveCliente.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByClaveCliente(ByVal ClaveCliente As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Try

            Dim strTableID As String = gNameFolioTable & Anio.ToString & Mes.ToString.PadLeft(2, "0"c)

            Dim EbookTableName As String = (New CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
            }).GetHeaderTableName(strTableID)

            Dim sql As String = String.Format("SELECT VW_ComprobantesEmitidos_New.*, NSF005_CLIENTES.*,NSF054_RFCEmisores.uuid FROM VW_ComprobantesEmitidos_New INNER JOIN [LORVAVEX].[NSF005_CLIENTES] ON NSF005_CLIENTES.RFCCliente = VW_ComprobantesEmitidos_New.clientId INNER JOIN [LORVAVEX].NSF054_RFCEmisores ON NSF054_RFCEmisores.[id] = VW_ComprobantesEmitidos_New.idInDataBase AND NSF005_CLIENTES.ClaveCliente = '{1}' AND YEAR(invoiceDate) = {2} AND Month(invoiceDate) = {3}", New String() {EbookTableName, Replace(ClaveCliente, "'", "''"), Anio.ToString, Mes.ToString})
            Return ExecuteDatatable(sql, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Devuelve la tabla de Comprobantes Emitidos por RFCCliente.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByRFCCliente(ByVal RFCCliente As String) As DataTable
        Try
            Dim sqlQuery As String = String.Format("SELECT * from [NSF042_FOLIO] ", gNameFolioTable)

            Dim TablesWithComprobantes As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            sqlQuery = ""

            Dim SeparatorText As String = ""

            Dim NumberOfTables As Integer = TablesWithComprobantes.Rows.Count

            Dim ContTable As Integer = 1

            For Each TableRow As DataRow In TablesWithComprobantes.Rows
                Dim EmpleadoID As Integer = CInt(TableRow(cFieldBookID))
                Dim strTableID As String = TableRow(gFieldTableID).ToString.Trim

                sqlQuery = sqlQuery & String.Format("SELECT vw_ComprobantesEmitidos{0}.*, NSF005_CLIENTES.NombreCliente FROM vw_ComprobantesEmitidos{0} INNER JOIN [LORVAVEX].[NSF005_CLIENTES] ON NSF005_CLIENTES.RFCCliente = vw_ComprobantesEmitidos{0}.clientId AND vw_ComprobantesEmitidos{0}.clientId = '{1}' ", strTableID, Replace(RFCCliente, "'", "''"))
                sqlQuery = sqlQuery & IIf(NumberOfTables > ContTable, String.Format("{0} ", gSQLSeparateQuery, SeparatorText), String.Empty)
                ContTable += 1
            Next
            sqlQuery = sqlQuery & gSQLSeparateQuery & " " & gSQLOrderBy

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Devuelve la tabla de Comprobantes Emitidos by FolioNumber.
    ''' </summary>
    Public Function GetComprobantesEmitidosTable_ByFolioNumber(ByVal FolioNumber As Integer) As DataTable
        Try
            Dim sqlQuery As String = String.Format("SELECT * from [NSF042_FOLIO] ", gNameFolioTable)

            Dim TablesWithComprobantes As DataTable = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            sqlQuery = ""

            Dim SeparatorText As String = ""

            Dim NumberOfTables As Integer = TablesWithComprobantes.Rows.Count

            Dim ContTable As Integer = 1

            For Each TableRow As DataRow In TablesWithComprobantes.Rows
                Dim EmpleadoID As Integer = CInt(TableRow(cFieldBookID))
                Dim strTableID As String = TableRow(gFieldTableID).ToString.Trim

                sqlQuery = sqlQuery & String.Format("SELECT vw_ComprobantesEmitidos{0}.* FROM vw_ComprobantesEmitidos{0} INNER JOIN [LORVAVEX].[NSF005_CLIENTES] ON NSF005_CLIENTES.RFCCliente = vw_ComprobantesEmitidos{0}.clientId WHERE [vw_ComprobantesEmitidos{0}].Folio33Series = {1} ", strTableID, FolioNumber)
                sqlQuery = sqlQuery & IIf(NumberOfTables > ContTable, String.Format("{0} ", gSQLSeparateQuery, SeparatorText), String.Empty)
                ContTable += 1
            Next

            Return ExecuteDatatable(sqlQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
