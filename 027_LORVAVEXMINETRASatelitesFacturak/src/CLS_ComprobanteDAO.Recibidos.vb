Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Catalogs
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.DataProviders
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Tools
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region " Funciones Públicas "

    Public Function GetComprobantesHastaLaFecha(ByVal FechaCorte As DateTime) As DataTable

        Dim dtComprobantes As DataTable = SqlHelper.ExecuteDatatable(GET_BOOKS, ConnectionString)
        Dim sb As New StringBuilder

        If (dtComprobantes IsNot Nothing) Then
            If (dtComprobantes.Rows.Count > 0) Then
                For Each dr As DataRow In dtComprobantes.Rows
                    If Not String.IsNullOrEmpty(dr("NombreTabla").ToString()) Then
                        If Not String.IsNullOrEmpty(sb.ToString().Trim()) Then
                            sb.AppendLine("union all")
                        End If
                        sb.AppendLine(
                            String.Format("select idcomprobante, fechafactura from {0} where convert(varchar(8), fechafactura, 112) <= {1}", dr("NombreTabla").ToString().Trim(), FechaCorte.ToString("yyyyMMdd")))
                    End If
                Next
            End If
        End If

        Dim dt As DataTable = Nothing
        If sb.ToString().Trim() <> String.Empty Then
            dt = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString)
        End If

        Return dt
    End Function

    ''' <summary>
    ''' BUSCA COMPROBANTES DE ACUERDO A LOS COMPROBANTES RECIBIDOS
    ''' </summary>
    Public Function FindBy(ComprobanteInfo As CLS_ComprobanteInfo) As List(Of CLS_ComprobanteInfo)

        Try
            Dim result As List(Of CLS_ComprobanteInfo) = Nothing
            Dim filtro As String
            Dim dt As DataTable
            If (ComprobanteInfo IsNot Nothing) Then
                Dim cmp_def As New CLS_ComprobanteInfo

                Dim cmd As New StringBuilder("select a.idcomprobante from VW_Comprobante a where 1=1 ")

                With ComprobanteInfo
                    If (String.Compare(.Email, cmp_def.Email, True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.EMAIL = ", Funciones.sqlEscape(.Email)))
                    End If
                    If (.FolioNumber <> cmp_def.FolioNumber) Then
                        cmd.Append(String.Format("{0}{1}", "and a.FOLIOEXTERNO = ", .FolioNumber))
                    End If
                    If (String.Compare(.FolioSeries, cmp_def.FolioSeries, True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.FOLIOSERIE = ", Funciones.sqlEscape(.FolioSeries)))
                    End If
                    If (.OperationBookId <> cmp_def.OperationBookId) Then
                        cmd.Append(String.Format("{0}{1}", "and a.LIBROOPERACIONID = ", .OperationBookId))
                    End If
                    If (.OperationId <> cmp_def.OperationId) Then
                        cmd.Append(String.Format("{0}{1}", "and a.OPERACIONID = ", .OperationId))
                    End If
                    If (.OperationType <> cmp_def.OperationType) Then
                        cmd.Append(String.Format("{0}{1}", "and a.OPERACIONTIPO = ", .OperationType))
                    End If
                    If (String.Compare(.ReceptorName, cmp_def.ReceptorName, True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.RECEPTORNOMBRE = ", Funciones.sqlEscape(.ReceptorName)))
                    End If
                    If (String.Compare(.ReceptorRfc, cmp_def.ReceptorRfc, True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.RECEPTORRFC = ", Funciones.sqlEscape(.ReceptorRfc)))
                    End If
                    If (.SerieId <> cmp_def.SerieId) Then
                        cmd.Append(String.Format("{0}{1}", "and a.SERIEID = ", .SerieId))
                    End If
                    If (String.Compare(.UUID, cmp_def.UUID, True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.UUID = ", Funciones.sqlEscape(.UUID)))
                    End If
                    If (String.Compare(.EmisorClave, cmp_def.EmisorClave, True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.EMISOR_CLAVE = ", Funciones.sqlEscape(.EmisorClave)))
                    End If
                    If (String.Compare(CStr(.EmisorRFC), CStr(cmp_def.EmisorRFC), True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.EMISOR_RFC = ", Funciones.sqlEscape(CStr(.EmisorRFC))))
                    End If
                    If (String.Compare(CStr(.EmisorName), CStr(cmp_def.EmisorName), True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.EMISOR_NOMBRE = ", Funciones.sqlEscape(CStr(.EmisorName))))
                    End If
                    If (String.Compare(.Moneda, cmp_def.Moneda, True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.MONEDA = ", Funciones.sqlEscape(.Moneda)))
                    End If
                    If (String.Compare(.Departamento, cmp_def.Departamento, True) <> 0) Then
                        cmd.Append(String.Format("{0}{1}", "and a.DEPARTAMENTO = ", Funciones.sqlEscape(.Departamento)))
                    End If
                End With

                Dim anioFactura, mesFactura, sql As String
                anioFactura = Format(ComprobanteInfo.InvoiceDate.Year, "0000")
                mesFactura = CStr(IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString()))

                sql = String.Format("select isnull(tabla,tablamaestra) from {0} where anio={1} and dbo.fn_tools_left_zero(mes)=dbo.fn_tools_left_zero({2})", MINETRA_CURRENTBOOKS_TABLENAME, anioFactura, mesFactura)
                Dim nombreTabla As String =
                    New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(sql)

                If Not String.IsNullOrEmpty(nombreTabla) Then
                    filtro = String.Format("select * from {0} a where a.idcomprobante in ({1})", nombreTabla, cmd.ToString())
                    dt = Me.ExecuteDatatable(filtro, Nothing, Nothing)
                    result = New List(Of CLS_ComprobanteInfo)
                    If (dt IsNot Nothing) Then
                        If (dt.Rows.Count > 0) Then
                            For Each dr As DataRow In dt.Rows
                                result.Add(Me.GetComprobante(dr))
                            Next
                        End If
                    End If
                End If
            Else
                Throw New Exception(String.Format("No se encontraron comprobantes pendientes de envio por crear a la tabla: {0}.", BookName))
            End If

            Return result
        Catch ex As Exception
            Dim newMessage As String = String.Format("CLS_ComprobanteDAO :: FindBy :: Error :: {0}", ex.Message)

            Console.WriteLine(newMessage)

            Throw New Exception(newMessage)
        End Try
    End Function

    Public Function GetComprobanteAsTable(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As DataTable

        Try

            Dim NombreTabla As String =
                    New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)

            Dim cmd As String
            Dim Tabla As DataTable

            If (ComprobanteInfo.UUID <> String.Empty) Then
                cmd = String.Format("select * from {0} a where a.uuid = '{1}'", NombreTabla, ComprobanteInfo.UUID.Replace("'", "''"))
                Tabla = Me.ExecuteDatatable(cmd, Nothing, Nothing)

            Else
                cmd = String.Format("select * from {0} a where a.idcomprobante = {1}", NombreTabla, ComprobanteInfo.Id)
                Tabla = Me.ExecuteDatatable(cmd, Nothing, Nothing)
            End If
            Return Tabla

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    Public Function GetComprobanteRecibido(ByVal FolioNumber As String) As CLS_ComprobanteInfo
        Try
            Dim result As CLS_ComprobanteInfo = Nothing
            If (FolioNumber IsNot Nothing) Then

                Dim dt As DataTable = SqlHelper.ExecuteDatatable(GET_BOOKS, Me.ConnectionString)
                Dim sb As New StringBuilder

                If (dt IsNot Nothing) Then
                    If (dt.Rows.Count > 0) Then
                        For Each dra As DataRow In dt.Rows
                            If (Not String.IsNullOrEmpty(dra("NombreTabla").ToString())) Then
                                If (Not String.IsNullOrEmpty(sb.ToString().Trim())) Then
                                    sb.AppendLine("union all")
                                End If
                                sb.AppendLine(
                                    String.Format("select {0} from {1} a where 1=1 {2}'{3}'", GetComprobanteFieldList(False), dra("NombreTabla").ToString().Trim(), "and a.FOLIOEXTERNO = ", FolioNumber.Replace("'", "''")))
                            End If
                        Next
                    End If
                End If

                If (Not String.IsNullOrEmpty(sb.ToString.Trim())) Then

                    dt = SqlHelper.ExecuteDatatable(sb.ToString(), Me.ConnectionString, 600)

                    If (dt IsNot Nothing) Then
                        If (dt.Rows.Count > 0) Then
                            result = GetComprobante(dt.Rows(0))
                        End If
                    End If
                End If
            Else
                Throw New Exception("No se ha indicado ningún número identificador")
            End If

            Return result
        Catch ex As Exception

            Dim newMessage As String = String.Format("CLS_ComprobanteDAO :: FindBy :: Error :: {0}", ex.Message)

            Console.WriteLine(newMessage)

            Throw New Exception(newMessage)

        End Try
    End Function

    Public Function GetComprobanteRecibido(ByVal ComprobanteId As Integer) As CLS_ComprobanteInfo
        Try
            Dim result As CLS_ComprobanteInfo = Nothing
            If (ComprobanteId > 0) Then

                Dim dtLibros As DataTable = SqlHelper.ExecuteDatatable(GET_BOOKS, Me.ConnectionString)
                Dim sb As New StringBuilder

                If (dtLibros IsNot Nothing) Then
                    If (dtLibros.Rows.Count > 0) Then
                        For Each dra As DataRow In dtLibros.Rows
                            If (Not String.IsNullOrEmpty(dra("NombreTabla").ToString())) Then
                                If (Not String.IsNullOrEmpty(sb.ToString().Trim())) Then
                                    sb.AppendLine("union all")
                                End If
                                sb.AppendLine(String.Format("select {0} from {1} a where 1=1 {2}{3}",
                                                            GetComprobanteFieldList(True),
                                                            dra("NombreTabla").ToString().Trim(),
                                                            "and a.IDCOMPROBANTE = ",
                                                            ComprobanteId))
                            End If
                        Next
                    End If
                End If

                If (Not String.IsNullOrEmpty(sb.ToString.Trim())) Then

                    dtLibros = SqlHelper.ExecuteDatatable(sb.ToString(), Me.ConnectionString, 600)

                    If (dtLibros IsNot Nothing) Then
                        If (dtLibros.Rows.Count > 0) Then
                            result = GetComprobante(dtLibros.Rows(0))
                        End If
                    End If
                End If
            Else
                Throw New Exception("No se ha indicado ningún número identificador")
            End If

            Return result
        Catch ex As Exception

            Dim newMessage As String = String.Format("CLS_ComprobanteDAO :: FindBy :: Error :: {0}", ex.Message)

            Console.WriteLine(newMessage)

            Throw New Exception(newMessage)

        End Try
    End Function

    Public Function GetComprobantesPendientesEnvioTable() As DataTable

        Try
            'VERIFICAMOS QUE TIPO DE CAMPO ES EL USADO PARA FILTRAR POR SUCURSAL
            Dim hm As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim isSucSituacion As Boolean = False
            Dim sucTable As String =
                    hm.GetHeaderTableName(SUCURSALES_BOOKNAME)
            If Not String.IsNullOrEmpty(sucTable) Then
                Dim sucBAL As New CLS_UserSucursalBAL
                Dim sucursalesUsuario As List(Of CLS_UserSucursalInfo) = sucBAL.GetUserSucursal([GLOBAL].gUsuario.Login)
                If (sucursalesUsuario.Count > 0) Then
                    isSucSituacion = True
                End If
            End If

            Dim isSerieSituacion As Boolean = False
            Dim serieTable As String = hm.GetHeaderTableName(SERIES_BOOKNAME)
            If Not String.IsNullOrEmpty(serieTable) Then
                Dim serieBAL As New CLS_UserSerieBAL
                Dim seriesUsuario As List(Of CLS_UserSerieInfo) = serieBAL.GetUserSerie([GLOBAL].gUsuario.Login)
                If (seriesUsuario.Count > 0) Then
                    isSerieSituacion = True
                End If
            End If

            Dim cmd As String = String.Format(COMPROBANTE_FILTRO_ENLAZADO_BOOK, MINETRA_CURRENTBOOKS_TABLENAME)
            Dim dtLibros As DataTable = ExecuteDatatable(cmd, Nothing, Nothing)
            Dim tablaEncabezado As String
            cmd = String.Empty
            Dim lfactura As String =
                    "[$pe_libro:Ebs_Comprobante.libroid$] as $pe_app:Ebs_Comprobante.libroid.app$, " &
                  "[$pe_libro:Ebs_Comprobante.letra$] as $pe_app:Ebs_Comprobante.libroid.app$, " &
                    "[$pe_libro:Ebs_Comprobante.folio$] as [$pe_app:Ebs_Comprobante.libroid.app$], " &
                  "[$pe_libro:Ebs_Comprobante.letra$] + convert(varchar, [$pe_libro:Ebs_Comprobante.folio$]) as $pe_app:Ebs_Comprobante.libroid.app$"
            Dim numLibros As Integer = dtLibros.Rows.Count : Dim numLibro As Integer = 1
            For Each rowLibro As DataRow In dtLibros.Rows
                Dim libro As Integer = CInt(rowLibro("IDLIBROOPERACION"))
                tablaEncabezado = hm.GetHeaderTableName(libro)
                If isSerieSituacion Then
                    If isSucSituacion Then
                        cmd &= String.Format(COMPROBANTE_DETALLE_FILTRO_SERIE_ENLAZADO, tablaEncabezado, serieTable, [GLOBAL].gUsuario.Login, sucTable)
                    Else
                        cmd &= String.Format(COMPROBANTE_DETALLE_FILTRO_SERIE,
                                tablaEncabezado, serieTable, [GLOBAL].gUsuario.Login)
                    End If
                Else
                    If isSucSituacion Then
                        cmd &= String.Format(COMPROBANTE_DETALLE_FILTRO_SUCURSAL_ENLAZADO,
                                tablaEncabezado, sucTable, [GLOBAL].gUsuario.Login)
                    Else
                        cmd &= String.Format(COMPROBANTE_DETALLE_BASE, tablaEncabezado)
                    End If
                End If
                cmd &= IIf(numLibros > numLibro, " union ", String.Empty)
                numLibro += 1
            Next
            Return ExecuteDatatable(cmd, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Public Function GetComprobantesPendientesEnvioTableSS() As DataTable

        Try
            'VERIFICAMOS QUE TIPO DE CAMPO ES EL USADO PARA FILTRAR POR SUCURSAL
            Dim hm As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim isSucSituacion As Boolean = False
            Dim sucTable As String =
                    hm.GetHeaderTableName(SUCURSALES_BOOKNAME)
            If Not String.IsNullOrEmpty(sucTable) Then
                Dim sucBAL As New CLS_UserSucursalBAL
                Dim sucursalesUsuario As List(Of CLS_UserSucursalInfo) = sucBAL.GetUserSucursal([GLOBAL].gUsuario.Login)
                If (sucursalesUsuario.Count > 0) Then
                    isSucSituacion = True
                End If
            End If

            Dim isSerieSituacion As Boolean = False
            Dim serieTable As String = hm.GetHeaderTableName(SERIES_BOOKNAME)
            If Not String.IsNullOrEmpty(serieTable) Then
                Dim serieBAL As New CLS_UserSerieBAL
                Dim seriesUsuario As List(Of CLS_UserSerieInfo) = serieBAL.GetUserSerie([GLOBAL].gUsuario.Login)
                If (seriesUsuario.Count > 0) Then
                    isSerieSituacion = True
                End If
            End If

            Dim cmd As String = String.Format(COMPROBANTE_FILTRO_ENLAZADO_BOOK, MINETRA_CURRENTBOOKS_TABLENAME)
            Dim dtLibros As DataTable = ExecuteDatatable(cmd, Nothing, Nothing)
            Dim tablaEncabezado As String
            cmd = String.Empty
            Dim tablalibros As String = String.Empty
            For Each rowLibro As DataRow In dtLibros.Rows
                Dim libro As Integer = CInt(rowLibro("IDLIBROOPERACION"))
                tablaEncabezado = hm.GetHeaderTableName(libro)
                If tablalibros = String.Empty Then
                    tablalibros = String.Format("isnull((select {0} form {0} where {0}.idcomprobante = c.idcomprobante), null)", tablaEncabezado)
                Else
                    tablalibros = String.Format("coalesce({1}, (select {0} form {0} where {0}.idcomprobante = c.idcomprobante))", tablaEncabezado, tablalibros)
                End If
            Next

            Dim bookinfo As CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("CFDI")
            Dim BID As String = String.Empty

            If bookinfo IsNot Nothing Then
                BID = String.Format("nci.bookid = {0}", bookinfo.Id)
            End If


#Region "DEFINIENDO EL TIPO LEGAL"
            Dim TipoLegal As String = String.Empty

            TipoLegal = String.Empty ' Iniciar Variable

            For Each rowLibro As DataRow In dtLibros.Rows
                Dim libro As Integer = CInt(rowLibro("IDLIBROOPERACION"))
                tablaEncabezado = hm.GetHeaderTableName(libro)
                If TipoLegal = String.Empty Then
                    TipoLegal = String.Format("'{0}'", tablaEncabezado)
                Else
                    TipoLegal &= String.Format(", '{0}'", tablaEncabezado)
                End If
            Next
#End Region

            cmd = String.Concat("SELECT ",
                            "c.idcomprobante as 'Id', ",
                            " c.libroid as 'TipoLegal', ",
                            " convert(varchar, c.seriecobro) as 'Folio', ",
                            "c.serie as 'Serie', ",
                            "case when ISNULL(c.cfdiimporte,0) > 0 then 10 else 0 end + (case when ISNULL(c.cfdidetalle, 0) > 0 then 1 else 0 end) as 'CFDiSS', ",
                            "case when ISNULL(c.cfdimporte,0) = 0 then 'SIMPLIFICADA' else 'SIMPCORP' end as 'TipoCFDi', ",
                                     "isnull(c.uuid,'') as 'UUID', ",
                                     "c.fechafactura as 'FechaFactura', ",
                                     "c.receptorrfc as 'ReceptorRFC', ",
                                     "c.receptornombre as 'ReceptorNombre', ",
                                     "c.operacionid as 'Operacionid', ",
                                     "c.[status] as 'Status' ",
                            " from (SELECT cm.LIBROID, ",
                                   " cm.comprobanteid as 'idlibro', ",
                                   " cm.SERIECOBRO, ",
                                   " cm.serie, ",
                                   " 'Cobro' as 'OPERACIONTIPO', ",
                                   " CM.FECHAFACTURA, ",
                                   " CM.RECEPTORRFC, ",
                                   " CM.RECEPTORNOMBRE, ",
                                   " (case when cmd.comprobanteid is null then null else cmd.comprobanteid end) as 'idcomprobante',",
                                   " (case when cmd.comprobanteid is null then null else cmd.uuid end) as 'uuid',",
                                   " (case when cmd.comprobanteid is null then null else cmd.cfdimporte end) as 'cfdiimporte',",
                                   " (case when cmd.comprobanteid is null then null else cmd.detid end) as 'cfdidetalle',",
                                   " CM.operacionid as 'operacionid', ",
                                   " cm.status as 'status'," &
                                   " row_number() over(partition by cm.comprobanteid order by cm.comprobanteid desc) as 'Dup' " &
                                    " FROM vw_cobros_comprob_erp as cm left join @tablacmd on cmd.comprobanteid = cm.comprobanteid " &
                            "  ) as c where c.LIBROID in (@LIBROS) and c.[Dup] = 1 order by c.SERIECOBRO ")

            'Terminando reemplazos Variables
            cmd = cmd.Replace(BID_REPLACE, BID).Replace(LIBROS_REPLACE, TipoLegal)

            'Reemplazos  de tabla maestra
            cmd = cmd.Replace("@tablacmd", tablalibros)

            Dim dt As DataTable = Nothing
            Try

                dt = ExecuteDatatable(cmd, Nothing, Nothing)

            Catch
                Throw
            End Try

            Return dt
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

    Public Function VerifyExistingCFDBooks() As Boolean

        Dim dt As DataTable =
            SqlHelper.ExecuteDatatable(String.Format(GET_EXISTING_CFD_BOOK,
                                                     MINETRA_CURRENTBOOKS_TABLENAME,
                                                     [GLOBAL].CONFIG.VersionNameField),
                                       [GLOBAL].CONFIG.SystemConnectionString)

        If (dt IsNot Nothing) Then
            If (dt.Rows.Count > 0) Then
                For Each dr As DataRow In dt.Rows
                    If (Not IsDBNull(dr(CLS_VersionDetalleInfo.DB_Columns.FieldName))) Then
                        SqlHelper.ExecuteNonQuery(String.Format(DELETE_FROM_MINETRA_CURRENTBOOKS, dr("IDLIBROOPERACION").ToString().Trim()),
                                                  [GLOBAL].CONFIG.SystemConnectionString)
                        CheckFields(dr(CLS_VersionDetalleInfo.DB_Columns.FieldName).ToString().Trim())
                    End If
                Next
            End If
        End If

        Return dt IsNot Nothing AndAlso dt.Rows.Count > 0
    End Function

End Class
