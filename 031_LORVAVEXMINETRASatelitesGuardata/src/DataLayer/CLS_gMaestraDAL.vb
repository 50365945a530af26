Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
    ''' <summary>
    ''' The master book's data layer (gMaestra) under its Guardata.Core name: eFacturasCore's
    ''' CLS_gMaestraDAL, with the members that only 032's C# pieces of this class hold, written in VB.
    ''' </summary>
    Partial Public Class CLS_gMaestraDAL
        Inherits Facturak.Data.CLS_gMaestraDAL

        Public Const m_BookNameOperacion As String = "gMaestraOperacion"
        Public Const m_BookNameOperacionENC As String = "gOperacionENC"
        Private HeaderTableName As String = String.Empty

        Public Overridable ReadOnly Property BookNameOperacion As String
            Get
                Return m_BookNameOperacion
            End Get
        End Property

        Public Overridable ReadOnly Property BookNameOperacionENC As String
            Get
                Return m_BookNameOperacionENC
            End Get
        End Property

        Public Property IsMisatix As Boolean
        Public Property IdImpuestoProducto As Integer
        Public Property IdDetalleComprobante As Integer
        Public Property IdFileAttach As Integer
        Public Property IdAddendanumOrden As Integer
        Public Property IdValesDeDespensa As Integer
        Public Property IdValesDeDespensaDET As Integer
        Public Property Cve_ImpuestoProducto As Integer

        ''' <summary>
        ''' Doubles single quotes so the value can sit inside a T-SQL string literal. A null input
        ''' stays null.
        ''' </summary>
        Private Shared Function EscapeSqlLiteral(value As String) As String
            Return If(value Is Nothing, Nothing, value.Replace("'", "''"))
        End Function

        Private Shared Function QuoteSqlLiteral(value As String) As String
            Return EscapeSqlLiteral(value)
        End Function

        ''' <summary>
        ''' Lists one day's tax-authority receipts whose origin is in the comma-separated Origenes
        ''' list. When Sellos is "S", the seal columns are included as well.
        ''' </summary>
        Public Function GetComprobantesSAT(DayDate As Date, Origenes As String, Sellos As String) As DataTable
            Try
                Dim Sql As StringBuilder = New StringBuilder()
                Dim oCLS_MAESTRA As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim gComprobanteSATENCName As String = oCLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC")
                Dim oDataTable As DataTable = New DataTable()

                ' Runs the query as dynamic SQL so the column list can vary with Sellos. Returns
                ' one row per GMAESTRASAT row of the day. The LEFT JOIN leaves the CP columns NULL
                ' where no matching header row exists.
                Sql.AppendLine("DECLARE @SQL NVARCHAR(MAX) ")
                Sql.AppendLine("SET @SQL=N'SELECT GM.ORIGENSAT,GM.TIPOCOMPROBANTESAT,")
                Sql.AppendLine("CP.SERIESAT,CP.FOLIOSAT,CP.UUIDSAT,GM.FECHAPAGOSAT,GM.FECHAFACTURACIONSAT,GM.FECHATIMBRADOSAT,")
                Sql.AppendLine("CP.DESCUENTOSAT,CP.IVASAT,CP.SUBTOTALSAT,CP.TOTALSAT ,")
                Sql.AppendLine("GM.ISHPORCENTAJESAT,GM.ISHIMPORTESAT,GM.MONTOPAGOSAT,GM.MONEDASAT,GM.TIPOCAMBIOSAT,")
                Sql.AppendLine("CP.EMISORRFCSAT,CP.EMISORRAZONSOCIALSAT,CP.EMISORNOEXTERIORSAT,CP.EMISORCALLESAT,CP.EMISORCODIGOPOSTALSAT,")
                Sql.AppendLine("CP.EMISORCOLONIASAT,CP.EMISORESTADOSAT,CP.EMISORMUNICIPIOSAT,CP.EMISORPAISSAT,")
                Sql.AppendLine("CP.RECEPTORRFCSAT,CP.RECEPTORRAZONSOCIALSAT,CP.RECEPTORNOEXTERIORSAT,CP.RECEPTORCALLESAT,")
                Sql.AppendLine("CP.RECEPTORCODIGOPOSTALSAT,CP.RECEPTORCOLONIASAT,CP.RECEPTORESTADOSAT,CP.RECEPTORMUNICIPIOSAT,CP.RECEPTORPAISSAT,")
                Sql.AppendLine("GM.VERSIONSAT,GM.METODODEPAGOSAT,CP.CONDICIONESDEPAGOSAT,CP.FORMADEPAGOSAT,")
                Sql.AppendLine("GM.MESSAT,GM.ANIOSAT,")
                Sql.AppendLine("CP.CFDIRELACIONADOUUIDSAT,CP.TIPORELACIONSAT,CP.RECEPTORRESIDENCIAFISCALSAT,")
                Sql.AppendLine("CP.RECEPTORNUMREGIDTRIBSAT,CP.RECEPTORUSOCFDISAT,CP.CANTIDADCONLETRASAT,")
                ' The column list is built as an open string literal that always ends with a
                ' comma. Both the optional seal block and the final SATNOCERTIFICADOSAT column
                ' depend on that trailing comma, so keep it if columns are reordered.
                Sql.AppendLine("GM.INFORMACIONSAT,GM.CLAVENOMINASAT,GM.TIPONOMINASAT,GM.PERIODICIDADPAGOSAT,GM.ACUSECANCELADOSAT,'")
                ' Sellos is compared in the outer batch, not in the dynamic SQL, so it needs only
                ' one level of escaping. Only the exact value 'S' adds the seal columns. Any other
                ' value, null included, leaves them out.
                Sql.AppendLine(String.Format("IF ('{0}'='S') BEGIN ", EscapeSqlLiteral(Sellos)))
                Sql.AppendLine("SET @SQL=@SQL +'CP.SELLOCFDSAT,CP.SATSELLOSAT,' ")
                Sql.AppendLine("END ")
                ' This line closes the column list and opens the FROM clause. The literal stays
                ' open until the WHERE text below closes it with a single quote before EXEC.
                Sql.AppendLine("SET @SQL = @SQL + 'CP.SATNOCERTIFICADOSAT FROM GMAESTRASAT GM ")
                Sql.AppendFormat("LEFT OUTER JOIN {0} CP ON GM.NUM_DOC=CP.IDGMAESTRASAT ", gComprobanteSATENCName)
                ' The filter matches day, month and year separately, so the time of day in DayDate
                ' plays no part. For example, 2024-03-05 23:10 selects every row invoiced on 5
                ' March 2024.
                Sql.AppendLine(String.Format(" WHERE DATEPART (DAY,GM.FECHAFACTURACIONSAT) = {0} AND DATEPART (MONTH,GM.FECHAFACTURACIONSAT) = {1} AND DATEPART (YEAR,GM.FECHAFACTURACIONSAT) = {2} ",
                    DayDate.Date.Day, DayDate.Date.Month, DayDate.Date.Year))
                ' Origenes is escaped twice because it sits inside a literal that is itself inside
                ' the dynamic @SQL string. The outer batch undoes one doubling and EXEC undoes the
                ' other, so O'X becomes O''''X here and reaches the split function as O'X. The
                ' '''+'{0}'+''' wrapping puts quotes around the value inside the dynamic text. The
                ' split function receives the whole comma-separated list, and rows whose origin is
                ' not in it are dropped. Rows with CANCELADOSAT = 1 are also excluded, and NULL
                ' counts as not cancelled.
                Sql.AppendLine(String.Format(" AND GM.ORIGENSAT IN (SELECT [VALUE] FROM UTILFN_SPLIT('''+'{0}'+''','','')) AND ISNULL(GM.CANCELADOSAT,0)<>1 ORDER BY GM.FECHAFACTURACIONSAT' ", EscapeSqlLiteral(EscapeSqlLiteral(Origenes))))
                Sql.AppendLine("EXEC (@SQL)")

                oDataTable = SqlHelper.ExecuteDatatable(Sql.ToString(), Me.ConnectionString)
                Return oDataTable
            Catch ex As Exception
                Dim excepcion_c As Exception = ex
                Throw New Exception(excepcion_c.Message)
            End Try
        End Function

        ''' <summary>
        ''' Looks up the UUID stored for the given ID. Returns an empty string when no row matches.
        ''' </summary>
        Public Function GetUUIDByID(ID As String) As String
            Try

                Dim oCLS_MAESTRA As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = ConnectionString}


                Me.HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName)


                If Not String.IsNullOrEmpty(Me.HeaderTableName) Then
                    Dim Sql As String

                    Sql = String.Format("SELECT {0} FROM {1} WHERE (NUM_DOC > 0) AND ({2} = '{3}') ", FieldName.uuid, Me.HeaderTableName, FieldName.ID, EscapeSqlLiteral(ID))

                    Dim oResult As Object = SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)
                    Return If(oResult IsNot Nothing, oResult.ToString(), String.Empty)
                End If
            Catch ex As Exception
                Dim excepcion_a As Exception = ex
                Throw New Exception(excepcion_a.Message)
            End Try


            Return Nothing

        End Function

        ''' <summary>
        ''' Turns a comma-separated list into quoted SQL literals for an IN (...) clause. Items may
        ''' arrive already quoted or bare. For example, "'Clientes', Proveedores" becomes
        ''' "'Clientes','Proveedores'". A null list gives an empty string.
        ''' </summary>
        Private Shared Function QuoteSqlLiteralList(values As String) As String
            Dim items = New List(Of string)()
            If values  Is Nothing Then return String.Empty
            For Each raw As String In values.Split(","c)
                Dim item As String = raw.Trim()
                ' Blank items, such as the one after a trailing comma, are dropped so they don't
                ' become empty literals.
                If item.Length = 0 Then Continue For
                ' An item already wrapped in quotes has them removed and its doubled quotes
                ' undone. This keeps the quotes from being escaped a second time when the item is
                ' re-quoted below.
                If item.Length >= 2  AndAlso  item(0) = "'"c  AndAlso  item(item.Length - 1) = "'"c Then item = item.Substring(1, item.Length - 2).Replace("''", "'")
                items.Add($"'{ QuoteSqlLiteral(item) }'")
            Next
            Return String.Join(",", items)
        End Function

        ''' <summary>
        ''' Reads one page of records through a stored procedure on the system connection rather
        ''' than the book connection. Origins and grouping ids go in as table-valued parameters. It
        ''' returns an empty list when the procedure gives no rows.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAñoNewSP(Mes As String, Anio As Integer, IncludeXML As Boolean, USUARIO As String, pFrom As Date, pTo As Date, pPorFechas As Boolean, pPagina As Integer, pRows As Integer, Origen As String, AgrupacionIdList As List(Of Integer), IsCancelledVisible As Boolean, ByRef BackgroundCallBack As CLS_BackgroundCallBack, pRFCReceptor As String, pRFCEmisor As String, pUUID As String) As List(Of CLS_gMaestraInfo)
            Try
                Dim maestra As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = ConnectionString}


                HeaderTableName = maestra.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(HeaderTableName) Then

                    Dim dtOrigen As DataTable = New DataTable()
                    dtOrigen.Columns.Add("origen")
                    ' Origen is split on commas. Blank entries are skipped below.
                    Dim ArrayOrigen As String() = Origen.Split(New Char() {","c})

                    For Each item As String In ArrayOrigen
                        If Not String.IsNullOrWhiteSpace(item) Then
                            Dim dr As DataRow = dtOrigen.NewRow()
                            ' Quotes are removed because each value is passed as raw data in a
                            ' table parameter, not as SQL text. For example, "'Clientes'" becomes
                            ' "Clientes".
                            dr("origen") = item.Replace("'", String.Empty)
                            dtOrigen.Rows.Add(dr)
                        End If

                    Next

                    Dim dtAgrup = New DataTable()
                    dtAgrup.Columns.Add("AGRUPACIONIDSAT")

                    For Each item In AgrupacionIdList
                        If Not String.IsNullOrWhiteSpace(item.ToString()) Then
                            Dim dr As DataRow = dtAgrup.NewRow()
                            dr("AGRUPACIONIDSAT") = item
                            dtAgrup.Rows.Add(dr)
                        End If

                    Next


                    ' Procedimiento almacenado
                    Dim sqlParameters As Hashtable = New Hashtable From {
                        { "@ANIO", Anio },
                        { "@MES", Mes },
                        {"@INCLUDEXML", If(IncludeXML, 1, 0)},
                        { "@USUARIO", USUARIO },
                        { "@pFrom", pFrom },
                        { "@pTo",pTo },
                        {"@pPorFechas", If(pPorFechas, 1, 0)},
                        { "@pPagina",pPagina },
                        { "@pRows",pRows },
                        { "@pOrigen",dtOrigen },
                        { "@pAgrupacionId",dtAgrup },
                        {"@pINCLUDECancelled", If(IsCancelledVisible, 1, 0)},
                        { "@pRFCCliente", pRFCReceptor },
                        {"@pRFCProveedor", pRFCEmisor},
                        {"@pUUID", pUUID}}
                    Dim dataTableFromStoredProcedure As DataTable = SqlHelper.GetTableFromStoredProcedure("usp_RPT_GUARDATA_GET_COMPROBANTES_AltoVolumen", sqlParameters, CONFIG.SystemConnectionString, 9999)


                    If dataTableFromStoredProcedure  IsNot Nothing  AndAlso  dataTableFromStoredProcedure.Rows.Count > 0 Then
                        Dim classList = New List(Of CLS_gMaestraInfo)()
                        For Each row As DataRow In dataTableFromStoredProcedure.Rows
                            classList.Add(GetEntityObjects(row, FieldName))
                        Next

                        Return classList
                    End If

                End If
            Catch ex As Exception
                Dim ex2 As Exception = ex
                Throw New Exception(ex2.Message)
            End Try

            Return New List(Of CLS_gMaestraInfo)()
        End Function

        ''' <summary>
        ''' Same filtering as the FieldName overload, but returns the raw DataTable. It returns null
        ''' when nothing matches.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAño2dt(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                Dim cls_MAESTRA = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' Only this table name is kept. The other two lookups have their results
                ' discarded.
                HeaderTableName = cls_MAESTRA.GetHeaderTableName(BookName)
                cls_MAESTRA.GetHeaderTableName("gComprobanteSATENC")
                cls_MAESTRA.GetHeaderTableName("gRecibosSAT")
                Dim stringBuilder = New System.Text.StringBuilder()
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim p As String = $"Maestra.{ FieldName.Origen } IN ('Clientes','Recibos de Nómina')"
                    Dim s As String = $"Maestra.{ FieldName.Origen } = 'Proveedores'"
                    'Region for Series filtering users
                    Dim usetserie As Integer = Convert.ToInt32(
                    SqlHelper.ExecuteScalar(
                        $"if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and num_doc > 0) select 1; else select 0;" , CONFIG.SystemConnectionString))

                    If usetserie > 0 Then p += $" and Maestra.{ FieldName.Serie } in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and UserSerie.num_doc > 0)"
                    If String.Compare(FieldName.Folio, "FolioSAT", True) <> 0 Then
                        Dim usetsucursal As Integer = Convert.ToInt32(
                        SqlHelper.ExecuteScalar(
                            $"if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and num_doc > 0) select 1; else select 0;" , CONFIG.SystemConnectionString))

                        If usetsucursal > 0 Then s += $" and Maestra.{ FieldName.Sucursal } in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{ QuoteSqlLiteral(gUsuario.Iniciales) }' and UserSucursal.num_doc > 0)"
                    End If

                    Dim q2 As String = $" AND (({ s }) or ({ p }))"
                    Dim stringBuilder2 As System.Text.StringBuilder = stringBuilder
                    ' TOP 1000 caps the rows returned, with no ORDER BY, so which 1000 rows come
                    ' back when more match is not fixed.
                    stringBuilder2.AppendLine($"SELECT TOP 1000 { FieldName.ID }, { FieldName.AgrupacionId }, { FieldName.Año }, { FieldName.Cancelado }, { FieldName.CanceladoContabilizado },")
                    stringBuilder2.AppendLine($"{ FieldName.ClaveNomina }, { FieldName.FechaFacturacion }, { FieldName.FechaGeneracionPoliza }, { FieldName.FechaPago },")
                    stringBuilder2.AppendLine($"{ FieldName.FechaTimbrado }, { FieldName.Folio }, { FieldName.IdPDF }, { FieldName.Informacion }, { FieldName.IsValid },")
                    stringBuilder2.AppendLine($"{ FieldName.Iva }, { FieldName.Mes }, { FieldName.Moneda }, { FieldName.Origen }, { FieldName.PeriodicidadPago },")
                    stringBuilder2.AppendLine($"{ FieldName.PolizaGenerada }, { FieldName.RazonSocialEmisor }, { FieldName.RazonSocialReceptor }, { FieldName.RFCEmisor }, { FieldName.RFCReceptor },")
                    stringBuilder2.AppendLine($"{ FieldName.Serie }, { FieldName.Subtotal }, LOWER({ FieldName.TipoComprobante }) AS { FieldName.TipoComprobante }, { FieldName.TipoDeCambio }, { FieldName.TipoNomina },")
                    stringBuilder2.AppendLine($"{ FieldName.Total }, { FieldName.uuid },")
                    stringBuilder2.AppendLine($"{ FieldName.AcuseCancelado },")
                    stringBuilder2.AppendLine($"{ FieldName.Descuento },")
                    stringBuilder2.AppendLine($"{ FieldName.ISHPorcentaje },{ FieldName.ISHImporte },")
                    stringBuilder2.AppendLine($"{ FieldName.VersionCFDI },")
                    stringBuilder2.AppendLine($"{FieldName.FormaDePago},")
                    stringBuilder2.AppendLine($"{FieldName.MetodoDePago}")
                    stringBuilder2.AppendLine($",{FieldName.MontoPago}")
                    If IncludeXML Then stringBuilder2.AppendLine($",{ FieldName.XML }")

                    stringBuilder2.AppendLine($"FROM { HeaderTableName } Maestra WHERE (NUM_DOC > 0) AND ({FieldName.Año} = '{ Anio }') AND ({FieldName.Mes} = '{ QuoteSqlLiteral(Mes) }') AND ({FieldName.Origen} IN ({ QuoteSqlLiteralList(Origen) })){ q2 }")

                    stringBuilder2 = Nothing
                    ' The table is returned to the caller, so it is not disposed here.
                    Dim result As DataTable = SqlHelper.ExecuteDatatable(stringBuilder.ToString(), ConnectionString, 900)
                    If result IsNot Nothing AndAlso result.Rows.Count > 0 Then
                        Return result
                    End If
                    Return Nothing
                End If
            Catch ex As Exception
                Dim ex2 As Exception = ex
                Throw New Exception(ex2.Message)
            End Try

            Return Nothing

        End Function

        ''' <summary>
        ''' Metodo implementado para buscar por UUID un registro en maestra GUARDATA
        ''' </summary>
        Public Function GetEntitydtbyUUID(IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, UUID As String, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As System.Data.DataTable
            Try
                Dim CLS_MAESTRA As CLS_MAESTRA = New CLS_MAESTRA()
                CLS_MAESTRA.ConnectionString = ConnectionString
                Me.HeaderTableName = CLS_MAESTRA.GetHeaderTableName(BookName)
                Dim Query As StringBuilder = New StringBuilder()
                If (Not String.IsNullOrEmpty(HeaderTableName)) Then
                    If Not IsSqlLiteralList(Origen) Then throw New ArgumentException("Origen", "Origen")

                    Dim FiltroUsuarios As String = String.Format("Maestra.{0} IN ('Clientes','Recibos de Nómina')", FieldName.Origen)
                    Dim FiltroProveedores As String = String.Format("Maestra.{0} = 'Proveedores'", FieldName.Origen)
                    Dim CondicionOr As String = String.Empty
                    Dim Iniciales As String = EscapeSqlLiteral(gUsuario.Iniciales)

                    Dim Query_Bloqueo_Serie As String = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", Iniciales)
                    Dim Bloqueo_Serie As Integer = Convert.ToInt32(SqlHelper.ExecuteScalar(Query_Bloqueo_Serie, CONFIG.SystemConnectionString))
                    If Bloqueo_Serie > 0 Then FiltroUsuarios = FiltroUsuarios + String.Format(" and Maestra.{0} in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{1}' and UserSerie.num_doc > 0)", FieldName.Serie, Iniciales)

                    If String.Compare(FieldName.Folio, "FolioSAT", True) <> 0 Then
                        Query_Bloqueo_Serie = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", Iniciales)
                        Bloqueo_Serie = Convert.ToInt32(SqlHelper.ExecuteScalar(Query_Bloqueo_Serie, CONFIG.SystemConnectionString))
                        If Bloqueo_Serie > 0 Then FiltroProveedores = FiltroProveedores + String.Format(" and Maestra.{0} in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{1}' and UserSucursal.num_doc > 0)", FieldName.Sucursal, Iniciales)
                    End If

                    CondicionOr = String.Format(" AND (({0}) or ({1}))", FiltroProveedores, FiltroUsuarios)

                    Dim DataQuery As DataTable

                    Query.AppendLine(String.Format("SELECT {0} [ID], {1}, {2}, {3}, {4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    Query.AppendLine(String.Format("{0}, {1}, {2}, {3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                    Query.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                    Query.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    Query.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    Query.AppendLine(String.Format("{0}, {1}, LOWER({2}) AS {2}, {3}, {4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    Query.AppendLine(String.Format("{0}, {1},", FieldName.Total, FieldName.uuid))
                    Query.AppendLine(String.Format("{0},", FieldName.AcuseCancelado))
                    Query.AppendLine(String.Format("{0},", FieldName.Descuento))
                    Query.AppendLine(String.Format("{0},{1},", FieldName.ISHPorcentaje, FieldName.ISHImporte))
                    Query.AppendLine(String.Format("{0},", FieldName.VersionCFDI))
                    Query.AppendLine(String.Format("{0},", FieldName.FormaDePago))
                    Query.AppendLine(String.Format("{0}", FieldName.MetodoDePago))
                    Query.AppendLine(String.Format(",{0}", FieldName.MontoPago))
                    If IncludeXML Then Query.AppendLine(String.Format(",{0}", FieldName.XML))
                    Query.AppendLine(String.Format("FROM {0} Maestra WHERE (NUM_DOC > 0) AND ({1} IN ({2})){3} AND {4}='{5}'", HeaderTableName, FieldName.Origen, Origen, CondicionOr, FieldName.uuid, EscapeSqlLiteral(UUID)))

                    DataQuery = SqlHelper.ExecuteDatatable(Query.ToString(), ConnectionString, 900)

                    If (DataQuery  IsNot Nothing)  AndAlso  (DataQuery.Rows.Count > 0) Then return DataQuery
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        Private Shared Function IsSqlLiteralList(Value As String) As Boolean
            Return (Value  IsNot Nothing)  AndAlso  Regex.IsMatch(Value, "^\s*'(?:[^']|'')*'(?:\s*,\s*'(?:[^']|'')*')*\s*$")
        End Function

        Public Function GetNominaExcelRFC(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As String
            Dim Query As String = String.Empty
            Try
                Dim CLS_MAESTRA As CLS_MAESTRA = New CLS_MAESTRA()
                Dim HeaderTable As String = String.Empty
                Dim HeaderTable_Comprobante As String = String.Empty
                Dim HeaderTable_Recibos As String = String.Empty

                If Satellite = 1 Then
                    HeaderTable = CLS_MAESTRA.GetHeaderTableName(String.Format("{0}SAT", m_BookName))
                    HeaderTable_Comprobante = CLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC")
                    HeaderTable_Recibos = CLS_MAESTRA.GetHeaderTableName("gRecibosSAT")
                Else
                    HeaderTable = CLS_MAESTRA.GetHeaderTableName(m_BookName)
                    HeaderTable_Comprobante = CLS_MAESTRA.GetHeaderTableName("gComprobanteENC")
                    HeaderTable_Recibos = CLS_MAESTRA.GetHeaderTableName("gRecibos")
                End If

                #Region "Armar Query"
                Dim QueryNomina As StringBuilder = New StringBuilder()
                QueryNomina.AppendLine(String.Format("DECLARE @QUERY NVARCHAR(MAX)"))
                QueryNomina.AppendLine(String.Format("DECLARE @CLAVECONCEPTO NVARCHAR(10)"))
                QueryNomina.AppendLine(String.Format("DECLARE @CONCEPTO NVARCHAR(100)"))
                QueryNomina.AppendLine(String.Format("DECLARE @IMPORTEGRAVADO NUMERIC(18,2)"))
                QueryNomina.AppendLine(String.Format("DECLARE @IMPORTEEXENTO NUMERIC(18,2)"))
                QueryNomina.AppendLine(String.Format("DECLARE @DEDUCCIONIMPORTE NUMERIC(18,2)"))
                QueryNomina.AppendLine(String.Format("DECLARE @PART1 NVARCHAR(MAX)"))
                QueryNomina.AppendLine(String.Format("SET @PART1=''"))
                QueryNomina.AppendLine(String.Format("SET @QUERY=''"))
                QueryNomina.AppendLine(String.Format("DECLARE @RECIBOS NVARCHAR(MAX)"))
                QueryNomina.AppendLine(String.Format("DECLARE @SUFIJO NVARCHAR(32) = REPLACE(CONVERT(NVARCHAR(36), NEWID()), '-', '')"))
                QueryNomina.AppendLine(String.Format("--//SE OBTIENEN LOS RECIBOS EN EL RANGO DE FECHAS INDICADO."))
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = 'SELECT M.{0}", FieldsMaestra.Origen))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Serie))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Folio))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.uuid))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.RFCReceptor))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.RazonSocialReceptor))
                QueryNomina.AppendLine(String.Format(",M.{0} AS PERCEPCIONES", FieldsMaestra.Subtotal))
                QueryNomina.AppendLine(String.Format(",M.{0} AS DEDUCCIONES", FieldsMaestra.Descuento))
                QueryNomina.AppendLine(String.Format(",M.{0} AS NETO", FieldsMaestra.Total))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Moneda))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.TipoDeCambio))
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.Version))
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.TipoNomina))
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.Series_Folios))
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.TipoRegimen))
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.TipoMovimiento))
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.Departamento))
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.Puesto))
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.NumEmpleado))
                QueryNomina.AppendLine(String.Format(",R.{0}", FieldsRecibo.PeriodicidadPago))
                QueryNomina.AppendLine(String.Format(",CONVERT(NVARCHAR(15),R.{0},105) AS {1}", FieldsRecibo.FechaPago, FieldsRecibo.FechaPago))
                QueryNomina.AppendLine(String.Format(",CONVERT(NVARCHAR(15),R.{0},105) AS {1}", FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaInicialPago))
                QueryNomina.AppendLine(String.Format(",CONVERT(NVARCHAR(15),R.{0},105) AS {1}", FieldsRecibo.FechaFinalPago, FieldsRecibo.FechaFinalPago))
                QueryNomina.AppendLine(String.Format(" ,ISNULL(R.{0},0) AS {1}", FieldsRecibo.NumDiasPagados, FieldsRecibo.NumDiasPagados))

                QueryNomina.AppendLine(String.Format(",(CASE R.{0}", FieldsRecibo.TipoMovimiento))
                QueryNomina.AppendLine(String.Format("       WHEN ''P'' THEN R.{0}", FieldsRecibo.TipoPercepcion_Deduccion))
                QueryNomina.AppendLine(String.Format("       WHEN ''D'' THEN R.{0}", FieldsRecibo.TipoPercepcion_Deduccion))
                QueryNomina.AppendLine(String.Format("       WHEN ''O'' THEN R.{0}", FieldsRecibo.TipoOtroPago))
                QueryNomina.AppendLine(String.Format("  END) AS CLAVECONCEPTO"))
                QueryNomina.AppendLine(String.Format(",(CASE R.{0}", FieldsRecibo.TipoMovimiento))
                QueryNomina.AppendLine(String.Format("       WHEN ''P'' THEN R.{0}", FieldsRecibo.Concepto))
                QueryNomina.AppendLine(String.Format("      WHEN ''D'' THEN R.{0}", FieldsRecibo.Concepto))
                QueryNomina.AppendLine(String.Format("       WHEN ''O'' THEN R.{0}", FieldsRecibo.OtroPagoConcepto))
                QueryNomina.AppendLine(String.Format("  END) AS {0}", FieldsRecibo.Concepto))
                QueryNomina.AppendLine(String.Format(" ,ISNULL(R.{0},0) AS {1}", FieldsRecibo.ImporteGravado, FieldsRecibo.ImporteGravado))
                QueryNomina.AppendLine(String.Format(",(CASE R.{0}", FieldsRecibo.TipoMovimiento))
                QueryNomina.AppendLine(String.Format("      WHEN ''P'' THEN ISNULL(R.{0},0) ", FieldsRecibo.ImporteExento))
                QueryNomina.AppendLine(String.Format("       WHEN ''D'' THEN ISNULL(R.{0},0)", FieldsRecibo.ImporteExento))
                QueryNomina.AppendLine(String.Format("       WHEN ''O'' THEN ISNULL(R.{0},0)", FieldsRecibo.OtroPagoImporte))
                QueryNomina.AppendLine(String.Format("  END) AS {0}", FieldsRecibo.ImporteExento))
                QueryNomina.AppendLine(String.Format(",ISNULL(R.{0},0) AS {1}", FieldsRecibo.DeduccionImporte, FieldsRecibo.DeduccionImporte))
                QueryNomina.AppendLine(String.Format("INTO ##RECIBOS_1_'+@SUFIJO+' "))
                QueryNomina.AppendLine(String.Format("FROM {0} M ", HeaderTable))
                QueryNomina.AppendLine(String.Format("        INNER JOIN {0} R ON R.{1} like M.{2} ", HeaderTable_Recibos, FieldsRecibo.ClaveNomina, FieldsMaestra.ClaveNomina))
                QueryNomina.AppendLine(String.Format("WHERE(M.{0} > 0)", FieldsMaestra.ID))
                QueryNomina.AppendLine(String.Format("       AND M.{0} = ''RECIBOS DE NÓMINA''", FieldsMaestra.Origen))
                QueryNomina.AppendLine(String.Format("        AND DATEADD(DD,0,DATEDIFF(DD,0,M.{0})) BETWEEN DATEADD(DD,0,DATEDIFF(DD,0,@FECHA_I)) AND DATEADD(DD,0,DATEDIFF(DD,0,@FECHA_F))", FieldsMaestra.FechaTimbrado))
                QueryNomina.AppendLine(String.Format("        AND ISNULL(M.{0},0) = 0", FieldsMaestra.Cancelado))
                QueryNomina.AppendLine(String.Format("AND ISNULL(M.CANCELADOSAT,0) = 0 AND M.RFCRECEPTORSAT IN('+@RFC+')'"))
                QueryNomina.AppendLine(String.Format("EXEC sp_executesql @RECIBOS, N'@FECHA_I NVARCHAR(MAX), @FECHA_F NVARCHAR(MAX)', @FECHA_I, @FECHA_F"))
                QueryNomina.AppendLine(String.Format("--//SE OBTIENEN LOS REGISTROS INDIVIDUALES POR RECIBO DE NOMINA."))
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = 'SELECT DISTINCT {0}, {1}, {2}, {3}, {4}, PERCEPCIONES, DEDUCCIONES, NETO, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13}, {14}, {15}, {16}, {17}, {18}'", FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio, FieldsRecibo.Version, FieldsRecibo.TipoNomina, FieldsRecibo.Series_Folios, FieldsRecibo.TipoRegimen, FieldsRecibo.Departamento, FieldsRecibo.Puesto, FieldsRecibo.NumEmpleado, FieldsRecibo.PeriodicidadPago, FieldsRecibo.FechaPago, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago, FieldsMaestra.uuid))
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = @RECIBOS + ' INTO ##RECIBOS_2_'+@SUFIJO+' FROM ##RECIBOS_1_'+@SUFIJO"))
                QueryNomina.AppendLine(String.Format("EXEC (@RECIBOS)"))
                QueryNomina.AppendLine(String.Format("--//LOOP PARA AGREGAR COLUMNAS POR CADA CONCEPTO A TABLA TEMPORAL"))
                QueryNomina.AppendLine(String.Format("DECLARE @CURSOR_1 CURSOR"))
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = 'SET @CURSOR_1 = CURSOR LOCAL FOR SELECT DISTINCT CLAVECONCEPTO, {0} FROM ##RECIBOS_1_'+@SUFIJO+'; OPEN @CURSOR_1'", FieldsRecibo.Concepto))
                QueryNomina.AppendLine(String.Format("EXEC sp_executesql @RECIBOS, N'@CURSOR_1 CURSOR OUTPUT', @CURSOR_1 OUTPUT"))
                QueryNomina.AppendLine(String.Format("FETCH @CURSOR_1 INTO @CLAVECONCEPTO, @CONCEPTO"))
                QueryNomina.AppendLine(String.Format("WHILE @@FETCH_STATUS=0"))
                QueryNomina.AppendLine(String.Format("BEGIN"))
                QueryNomina.AppendLine(String.Format("    IF ISNULL(@CLAVECONCEPTO,'')<>'' AND ISNULL(@CONCEPTO,'')<>''"))
                QueryNomina.AppendLine(String.Format("        SET @PART1 = @PART1 + CHAR(13) + N',SUM(CASE WHEN R1.CLAVECONCEPTO = '''+@CLAVECONCEPTO+''' AND R1.{0} = '''+@CONCEPTO+''' THEN (R1.{1}+R1.{2}+R1.{3}) ELSE 0 END) AS ['+@CLAVECONCEPTO+'-'+@CONCEPTO+']'", FieldsRecibo.Concepto, FieldsRecibo.ImporteGravado, FieldsRecibo.ImporteExento, FieldsRecibo.DeduccionImporte))
                QueryNomina.AppendLine(String.Format("    FETCH @CURSOR_1 INTO @CLAVECONCEPTO, @CONCEPTO "))
                QueryNomina.AppendLine(String.Format("END "))
                QueryNomina.AppendLine(String.Format("SET @QUERY = @QUERY + 'SELECT R2.{0}, R2.{1}, R2.{2}, R2.{3}, R2.{4}, R2.{5}, R2.{6}, R2.{7}, R2.{8}, R2.{9}, R2.{10}, R2.{11}, R2.{12}, R2.{13}, R2.{14}, R2.{15}, R2.{16}, R2.{17}, R2.{18}, R2.{19}, R2.{20} '", FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, "PERCEPCIONES", "DEDUCCIONES", "NETO", FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio, FieldsRecibo.Version, FieldsRecibo.TipoNomina, FieldsRecibo.Series_Folios, FieldsRecibo.TipoRegimen, FieldsRecibo.Departamento, FieldsRecibo.Puesto, FieldsRecibo.NumEmpleado, FieldsRecibo.PeriodicidadPago, FieldsRecibo.FechaPago, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago))
                QueryNomina.AppendLine(String.Format("SET @QUERY = @QUERY + @PART1 + CHAR(13)"))
                QueryNomina.AppendLine(String.Format("SET @QUERY = @QUERY + 'FROM ##RECIBOS_2_'+@SUFIJO+' R2 INNER JOIN ##RECIBOS_1_'+@SUFIJO+' R1 ON R2.{0}=R1.{0} ' +CHAR(13)", FieldsMaestra.uuid))
                QueryNomina.AppendLine(String.Format("SET @QUERY = @QUERY + 'GROUP BY R2.{0}, R2.{1}, R2.{2}, R2.{3}, R2.{4}, R2.{5}, R2.{6}, R2.{7}, R2.{8}, R2.{9}, R2.{10}, R2.{11}, R2.{12}, R2.{13}, R2.{14}, R2.{15}, R2.{16}, R2.{17}, R2.{18}, R2.{19}, R2.{20} '", FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, "PERCEPCIONES", "DEDUCCIONES", "NETO", FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio, FieldsRecibo.Version, FieldsRecibo.TipoNomina, FieldsRecibo.Series_Folios, FieldsRecibo.TipoRegimen, FieldsRecibo.Departamento, FieldsRecibo.Puesto, FieldsRecibo.NumEmpleado, FieldsRecibo.PeriodicidadPago, FieldsRecibo.FechaPago, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago))
                QueryNomina.AppendLine(String.Format("PRINT @QUERY"))
                QueryNomina.AppendLine(String.Format("--//SE OBTIENE RESULTADO DE NOMINA EN FORMATO TABLA"))
                QueryNomina.AppendLine(String.Format("EXEC (@QUERY)"))
                QueryNomina.AppendLine(String.Format("--SE ELIMINAN LAS TABLAS TEMPORALES"))
                QueryNomina.AppendLine(String.Format("SET @RECIBOS = 'DROP TABLE ##RECIBOS_1_'+@SUFIJO+' DROP TABLE ##RECIBOS_2_'+@SUFIJO"))
                QueryNomina.AppendLine(String.Format("EXEC (@RECIBOS)"))
                #End Region
                Query = QueryNomina.ToString()
                Return Query
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetNomina(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As String
            Dim Query As String = String.Empty
            Try
                Dim CLS_MAESTRA As CLS_MAESTRA = New CLS_MAESTRA()
                Dim HeaderTable As String = String.Empty
                Dim HeaderTable_Comprobante As String = String.Empty
                Dim HeaderTable_Recibos As String = String.Empty

                If Satellite = 1 Then
                    HeaderTable = CLS_MAESTRA.GetHeaderTableName(String.Format("{0}SAT", m_BookName))
                    HeaderTable_Comprobante = CLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC")
                    HeaderTable_Recibos = CLS_MAESTRA.GetHeaderTableName("gRecibosSAT")
                Else
                    HeaderTable = CLS_MAESTRA.GetHeaderTableName(m_BookName)
                    HeaderTable_Comprobante = CLS_MAESTRA.GetHeaderTableName("gComprobanteENC")
                    HeaderTable_Recibos = CLS_MAESTRA.GetHeaderTableName("gRecibos")
                End If

                #Region "Armar Query"
                Dim QueryNomina As StringBuilder = New StringBuilder()
                QueryNomina.AppendLine(String.Format("DECLARE @QUERY NVARCHAR(MAX)"))
                QueryNomina.AppendLine(String.Format("DECLARE @CLAVECONCEPTO NVARCHAR(10)"))
                QueryNomina.AppendLine(String.Format("DECLARE @CONCEPTO NVARCHAR(100)"))
                QueryNomina.AppendLine(String.Format("DECLARE @IMPORTEGRAVADO NUMERIC(18,2)"))
                QueryNomina.AppendLine(String.Format("DECLARE @IMPORTEEXENTO NUMERIC(18,2)"))
                QueryNomina.AppendLine(String.Format("DECLARE @DEDUCCIONIMPORTE NUMERIC(18,2)"))
                QueryNomina.AppendLine(String.Format("DECLARE @PART1 NVARCHAR(MAX)"))
                QueryNomina.AppendLine(String.Format("SET @PART1=''"))
                QueryNomina.AppendLine(String.Format("SET @QUERY=''"))
                QueryNomina.AppendLine(String.Format("--//SE OBTIENEN LOS RECIBOS EN EL RANGO DE FECHAS INDICADO."))
                QueryNomina.AppendLine(String.Format("Select M.{0}", FieldsMaestra.Origen))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Serie))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Folio))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.uuid))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.RFCReceptor))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.RazonSocialReceptor))
                QueryNomina.AppendLine(String.Format(",M.{0} AS PERCEPCIONES", FieldsMaestra.Subtotal))
                QueryNomina.AppendLine(String.Format(",M.{0} AS DEDUCCIONES", FieldsMaestra.Descuento))
                QueryNomina.AppendLine(String.Format(",M.{0} AS NETO", FieldsMaestra.Total))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.Moneda))
                QueryNomina.AppendLine(String.Format(",M.{0}", FieldsMaestra.TipoDeCambio))
                QueryNomina.AppendLine(String.Format("INTO #RECIBOS_1 "))
                QueryNomina.AppendLine(String.Format("FROM {0} M ", HeaderTable))
                QueryNomina.AppendLine(String.Format("WHERE(M.{0} > 0)", FieldsMaestra.ID))
                QueryNomina.AppendLine(String.Format("       AND M.{0} = 'RECIBOS DE NÓMINA'", FieldsMaestra.Origen))
                QueryNomina.AppendLine(String.Format("        AND DATEADD(DD,0,DATEDIFF(DD,0,M.{0})) BETWEEN DATEADD(DD,0,DATEDIFF(DD,0,@FECHA_I)) AND DATEADD(DD,0,DATEDIFF(DD,0,@FECHA_F))", FieldsMaestra.FechaTimbrado))
                QueryNomina.AppendLine(String.Format("        AND ISNULL(M.{0},0) = 0", FieldsMaestra.Cancelado))
                QueryNomina.AppendLine(String.Format("--//SE OBTIENEN LOS REGISTROS INDIVIDUALES POR RECIBO DE NOMINA."))
                QueryNomina.AppendLine(String.Format("SELECT DISTINCT {0}, {1}, {2}, {3}, {4}, PERCEPCIONES, DEDUCCIONES, NETO, {5}, {6}",
                                                                        FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio))
                QueryNomina.AppendLine(String.Format("INTO #RECIBOS_2"))
                QueryNomina.AppendLine(String.Format("FROM #RECIBOS_1"))

                QueryNomina.AppendLine(String.Format("--//SE OBTIENE RESULTADO DE NOMINA EN FORMATO TABLA"))
                QueryNomina.AppendLine(String.Format("select ORIGENSAT, SERIESAT, FOLIOSAT, RFCRECEPTORSAT, RAZONSOCIALRECEPTORSAT, PERCEPCIONES, DEDUCCIONES, NETO, MONEDASAT, TIPOCAMBIOSAT from #RECIBOS_2  "))
                QueryNomina.AppendLine(String.Format("order by ORIGENSAT, SERIESAT, FOLIOSAT, RFCRECEPTORSAT, RAZONSOCIALRECEPTORSAT, PERCEPCIONES, DEDUCCIONES, NETO, MONEDASAT, TIPOCAMBIOSAT "))
                QueryNomina.AppendLine(String.Format("--SE ELIMINAN LAS TABLAS TEMPORALES"))
                QueryNomina.AppendLine(String.Format("DROP TABLE #RECIBOS_1"))
                QueryNomina.AppendLine(String.Format("DROP TABLE #RECIBOS_2"))
                #End Region
                Query = QueryNomina.ToString()
                Return Query
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Turns a comma-separated list into quoted SQL literals. Each item is trimmed of spaces
        ''' and outer quotes, then escaped. Example: "'Clientes', Proveedores" becomes
        ''' "'Clientes','Proveedores'". An item that itself contains a comma is split in two.
        ''' </summary>
        Private Shared Function QuoteSqlList(values As String) As String
            If values  Is Nothing Then return values
            Return String.Join(",", values.Split(","c).Select(Function(v) "'" + EscapeSqlLiteral(v.Trim().Trim("'"c)) + "'"))
        End Function

        ''' <summary>
        ''' Returns one day's receipts with their withheld ISR and IVA totals, limited by origin,
        ''' receipt type, an optional single RFC, and the user's series and branch assignments. The
        ''' result is null when nothing matches or the header table is not found.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAñoExportExcelDaybyDay(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Origen As String, specificDay As Date, TipoComprobante As String, RFCEmisorP As String, RFCReceptorC As String) As System.Data.DataTable
            Try
                Dim oCLS_MAESTRA As CLS_MAESTRA
                oCLS_MAESTRA = New CLS_MAESTRA()
                oCLS_MAESTRA.ConnectionString = ConnectionString
                ' An empty header table name skips the whole query, and the method returns null.
                HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName)
                Dim cfdRelacionadobooName As String = oCLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC")
                Dim recibosSATBookName As String = oCLS_MAESTRA.GetHeaderTableName("gRecibosSAT")
                Dim sbQuery As StringBuilder = New StringBuilder()

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim filtroAdicionalQuery As String = String.Format("Maestra.{0} IN ('Clientes','Recibos de Nómina')", FieldName.Origen)
                    Dim filtroAdicionalQueryP As String = String.Format("Maestra.{0} = 'Proveedores'", FieldName.Origen)
                    Dim filtroAdicional As String
                    Dim filtroAdicionalTipoComprobante As String = String.Empty
                    Dim filtroAdicionalRFC As String = String.Empty
                    Dim sQuery As String
                    ' Returns 1 only when the 'aud_userserie' setting is active and this user has
                    ' at least one assigned series row. The cast to int expects the scalar to be a
                    ' SQL int, and the branch check below follows the same pattern.
                    sQuery = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))
                    Dim res As Integer
                    res = CType(SqlHelper.ExecuteScalar(sQuery, PROCNASA.GLOBAL.CONFIG.SystemConnectionString), Integer)
                    ' The series restriction is appended to the Clientes/Recibos de Nómina branch
                    ' only, so supplier rows are never filtered by series.
                    If res > 0 Then filtroAdicionalQuery += String.Format(" and Maestra.{0} in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{1}' and UserSerie.num_doc > 0)", FieldName.Serie, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))

                    ' The comparison ignores case. When the folio field is named FolioSAT, the
                    ' branch lookup is skipped entirely and suppliers are never restricted by
                    ' branch.
                    If String.Compare(FieldName.Folio, "FolioSAT", True) <> 0 Then
                        ' Same check as above, for branches: it returns 1 only when
                        ' 'aud_usersucursal' is active and the user has assigned branches.
                        sQuery = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))
                        res = CType(SqlHelper.ExecuteScalar(sQuery, PROCNASA.GLOBAL.CONFIG.SystemConnectionString), Integer)
                        If res > 0 Then filtroAdicionalQueryP += String.Format(" and Maestra.{0} in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{1}' and UserSucursal.num_doc > 0)", FieldName.Sucursal, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))
                    End If
                    ' A row passes if it matches either branch. Example: " AND ((Maestra.Origen =
                    ' 'Proveedores') or (Maestra.Origen IN ('Clientes','Recibos de Nómina')))"
                    ' before any series or branch clauses are added.
                    filtroAdicional = String.Format(" AND (({0}) or ({1}))", filtroAdicionalQueryP, filtroAdicionalQuery)

                    ' Despite its name, this holds the day filter. DATEDIFF(DAY, ...) = 0 matches
                    ' any time on that calendar day. The date is sent as yyyyMMdd, so 5 March
                    ' 2024 becomes '20240305'.
                    filtroAdicionalTipoComprobante = String.Format(" AND DATEDIFF(DAY, {0}, '{1}') = 0", FieldName.FechaFacturacion, specificDay.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture))

                    ' An RFC filter applies only when exactly one of the two RFCs is given. If
                    ' both or neither are given, no RFC restriction is added. The value is
                    ' upper-cased before comparing.
                    If (String.IsNullOrWhiteSpace(RFCReceptorC)  AndAlso  Not String.IsNullOrWhiteSpace(RFCEmisorP)) Then filtroAdicionalRFC = String.Format(" AND {0} = '{1}'", FieldName.RFCEmisor, EscapeSqlLiteral(RFCEmisorP.ToUpper()))

                    ' The receptor case is the mirror of the emisor case. At most one of the two
                    ' assignments can run.
                    If (String.IsNullOrWhiteSpace(RFCEmisorP)  AndAlso  Not String.IsNullOrWhiteSpace(RFCReceptorC)) Then filtroAdicionalRFC = String.Format(" AND {0} = '{1}'", FieldName.RFCReceptor, EscapeSqlLiteral(RFCReceptorC.ToUpper()))

                    Dim sbsQuery As StringBuilder = sbQuery
                    sbsQuery.AppendLine(String.Format("SELECT Maestra.{0}, {1}, {2}, {3}, {4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, {2}, {3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, LOWER({2}) AS {2}, {3}, {4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    sbsQuery.AppendLine(String.Format("{0}, {1},", FieldName.Total, FieldName.uuid))
                    sbsQuery.AppendLine(String.Format("{0},", FieldName.AcuseCancelado))
                    sbsQuery.AppendLine(String.Format("{0},", FieldName.Descuento))
                    sbsQuery.AppendLine(String.Format("{0},{1},", FieldName.ISHPorcentaje, FieldName.ISHImporte))
                    sbsQuery.AppendLine(String.Format("{0},", FieldName.VersionCFDI))
                    sbsQuery.AppendLine(String.Format("{0},", FieldName.FormaDePago))
                    sbsQuery.AppendLine(String.Format("{0}", FieldName.MetodoDePago))
                    sbsQuery.AppendLine(String.Format(",{0},", FieldName.MontoPago))
                    ' Withheld ISR and IVA are summed per receipt from the retention rows. A
                    ' receipt with no retention rows gets 0 through the ELSE branch.
                    sbsQuery.AppendLine(String.Format("SUM(CASE WHEN IR.impuesto ='ISR' THEN IR.importe ELSE 0 END) AS 'ISR RETENIDO',"))
                    sbsQuery.AppendLine(String.Format("SUM(CASE WHEN IR.impuesto ='IVA' THEN IR.importe ELSE 0 END) AS 'IVA RETENIDO'"))
                    If IncludeXML Then sbsQuery.AppendLine(String.Format(",{0}", FieldName.XML))
                    sbsQuery.AppendLine(String.Format("FROM {0} Maestra ", HeaderTableName))

                    sbsQuery.AppendLine(String.Format("LEFT JOIN Aud_ImpuestosRetenciones IR ON IR.IdComprobante = Maestra.NUM_DOC "))
                    sbsQuery.AppendLine(String.Format("LEFT JOIN (SELECT DISTINCT IdComprobante FROM Aud_ImpuestosTraslados) IT ON IT.IdComprobante = Maestra.NUM_DOC "))

                    ' Origen is wrapped in quotes and then re-split by QuoteSqlList, so "Clientes"
                    ' and "'Clientes','Proveedores'" both produce a valid IN list. TipoComprobante
                    ' is used with LIKE, so a % or _ in it acts as a wildcard. Mes and Anio are
                    ' passed in but not referenced here, so only the day filter limits the date
                    ' range.
                    sbsQuery.AppendLine(String.Format(" WHERE (Maestra.NUM_DOC > 0) AND ({5} IN ({6})){7} AND {8} LIKE '{9}' {10} {12} " , HeaderTableName, Mes, Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, QuoteSqlList("'" + Origen + "'"), filtroAdicional, FieldName.TipoComprobante, EscapeSqlLiteral(TipoComprobante), filtroAdicionalTipoComprobante, FieldName.ID, filtroAdicionalRFC))


                    ' Every non-aggregated column in the SELECT must appear here in the same form,
                    ' including LOWER(TipoComprobante) and the optional XML column. Otherwise SQL
                    ' Server rejects the query.
                    sbsQuery.AppendLine(String.Format(" GROUP BY Maestra.{0}, {1}, {2}, {3}, {4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, {2}, {3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    sbsQuery.AppendLine(String.Format("{0}, {1}, LOWER({2}), {3}, {4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    sbsQuery.AppendLine(String.Format("{0}, {1},", FieldName.Total, FieldName.uuid))
                    sbsQuery.AppendLine(String.Format("{0},", FieldName.AcuseCancelado))
                    sbsQuery.AppendLine(String.Format("{0},", FieldName.Descuento))
                    sbsQuery.AppendLine(String.Format("{0},{1},", FieldName.ISHPorcentaje, FieldName.ISHImporte))
                    sbsQuery.AppendLine(String.Format("{0},", FieldName.VersionCFDI))
                    sbsQuery.AppendLine(String.Format("{0},", FieldName.FormaDePago))
                    sbsQuery.AppendLine(String.Format("{0}", FieldName.MetodoDePago))
                    sbsQuery.AppendLine(String.Format(",{0}", FieldName.MontoPago))
                    If IncludeXML Then sbsQuery.AppendLine(String.Format(",{0}", FieldName.XML))
                    ' Only placeholder {11}, the ID field, is used from this argument list.
                    sbsQuery.AppendLine(String.Format(" ORDER BY {11}" , HeaderTableName, Mes, Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, Origen, filtroAdicional, FieldName.TipoComprobante, TipoComprobante, filtroAdicionalTipoComprobante, FieldName.ID, filtroAdicionalRFC))

                    sbsQuery = Nothing
                    ' The command timeout is 900 seconds. An empty result returns null rather than
                    ' an empty table, so callers must check for null.
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString, 900)
                    If dt  IsNot Nothing Then
                        Return If(dt.Rows.Count > 0, dt, Nothing)
                    End If
                End If

                Return Nothing

            Catch ex As System.Exception
                ' Only the message survives. The original exception type, inner exception and
                ' stack trace are not passed on.
                Throw New System.Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Uses the same filters as the spreadsheet variant but selects only identifying columns
        ''' and totals. All queries, including the series and branch checks, run against the
        ''' ConnectionString argument rather than the system connection.
        ''' </summary>
        Public Function GetEntityObjectsbyExport_XML_PDF_DaybyDay(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Origen As String, specificDay As Date, TipoComprobante As String, RFCEmisorP As String, RFCReceptorC As String, ConnectionString As String) As System.Data.DataTable
            Try
                Dim oCLS_MAESTRA As CLS_MAESTRA
                oCLS_MAESTRA = New CLS_MAESTRA()
                oCLS_MAESTRA.ConnectionString = ConnectionString
                HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName)
                Dim cfdRelacionadobooName As String = oCLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC")
                Dim recibosSATBookName As String = oCLS_MAESTRA.GetHeaderTableName("gRecibosSAT")
                Dim sbQuery As StringBuilder = New StringBuilder()

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim filtroAdicionalQuery As String = String.Format("Maestra.{0} IN ('Clientes','Recibos de Nómina')", FieldName.Origen)
                    Dim filtroAdicionalQueryP As String = String.Format("Maestra.{0} = 'Proveedores'", FieldName.Origen)
                    Dim filtroAdicional As String
                    Dim filtroAdicionalTipoComprobante As String = String.Empty
                    Dim filtroAdicionalRFC As String = String.Empty
                    Dim sQuery As String
                    sQuery = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))
                    Dim res As Integer
                    res = CType(SqlHelper.ExecuteScalar(sQuery, ConnectionString), Integer)
                    If res > 0 Then filtroAdicionalQuery += String.Format(" and Maestra.{0} in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{1}' and UserSerie.num_doc > 0)", FieldName.Serie, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))

                    If String.Compare(FieldName.Folio, "FolioSAT", True) <> 0 Then
                        sQuery = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))
                        res = CType(SqlHelper.ExecuteScalar(sQuery, ConnectionString), Integer)
                        If res > 0 Then filtroAdicionalQueryP += String.Format(" and Maestra.{0} in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{1}' and UserSucursal.num_doc > 0)", FieldName.Sucursal, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))
                    End If
                    filtroAdicional = String.Format(" AND (({0}) or ({1}))", filtroAdicionalQueryP, filtroAdicionalQuery)

                    filtroAdicionalTipoComprobante = String.Format(" AND DATEDIFF(DAY, {0}, '{1}') = 0", FieldName.FechaFacturacion, specificDay.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture))

                    If (String.IsNullOrWhiteSpace(RFCReceptorC)  AndAlso  Not String.IsNullOrWhiteSpace(RFCEmisorP)) Then filtroAdicionalRFC = String.Format(" AND {0} = '{1}'", FieldName.RFCEmisor, EscapeSqlLiteral(RFCEmisorP.ToUpper()))

                    If (String.IsNullOrWhiteSpace(RFCEmisorP)  AndAlso  Not String.IsNullOrWhiteSpace(RFCReceptorC)) Then filtroAdicionalRFC = String.Format(" AND {0} = '{1}'", FieldName.RFCReceptor, EscapeSqlLiteral(RFCReceptorC.ToUpper()))


                    Dim sbsQuery As StringBuilder = sbQuery

                    sbsQuery.AppendLine(String.Format("SELECT Maestra.{0}, {1}, {2}, {3}, {4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    sbsQuery.AppendLine(String.Format("{0}, {1}", FieldName.Total, FieldName.uuid))

                    sbsQuery.AppendLine(String.Format("FROM {0} Maestra ", HeaderTableName))

                    sbsQuery.AppendLine(String.Format(" WHERE (Maestra.NUM_DOC > 0) AND ({5} IN ({6})){7} AND {8} LIKE '{9}' {10} {12} " , HeaderTableName, Mes, Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, QuoteSqlList("'" + Origen + "'"), filtroAdicional, FieldName.TipoComprobante, EscapeSqlLiteral(TipoComprobante), filtroAdicionalTipoComprobante, FieldName.ID, filtroAdicionalRFC))
                    sbsQuery.AppendLine(String.Format(" ORDER BY {0}" , FieldName.ID))

                    sbsQuery = Nothing
                    ' The exact SQL text is written to QUERYCONIMPUESTOS.txt in the application
                    ' folder before it runs.
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(System.Windows.Forms.Application.StartupPath + "\QUERYCONIMPUESTOS.txt", sbQuery.ToString())
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString, 900)
                    If dt  IsNot Nothing Then
                        Return If(dt.Rows.Count > 0, dt, Nothing)
                    End If
                End If

                Return Nothing

            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Tries each connection in order. The first one whose book resolves to a header table ends
        ''' the loop with a return, so later connections are not reached.
        ''' </summary>
        Public Function GetEntityObjectsToExport_XML_PDF_ByUUIDs(UUIDs As System.Data.DataTable, stringConnections As String()) As System.Data.DataTable
            Try
                For Each connection As String In stringConnections
                    Dim oCLS_MAESTRA As CLS_MAESTRA
                    oCLS_MAESTRA = New CLS_MAESTRA()
                    oCLS_MAESTRA.ConnectionString = connection
                    HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName)
                    Dim sbQuery As StringBuilder = New StringBuilder()

                    If Not String.IsNullOrEmpty(HeaderTableName) Then
                        Dim sbsQuery As StringBuilder = sbQuery
                        sbsQuery.AppendLine(String.Format("CREATE TABLE #TEMP1 (" + Environment.NewLine))
                        sbsQuery.AppendLine(String.Format("PARAMETRO VARCHAR (255) NOT NULL," + Environment.NewLine))
                        sbsQuery.AppendLine(String.Format(");" + Environment.NewLine))
                        sbsQuery = Nothing
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), connection, 900)
                        If dt  IsNot Nothing Then
                            Return If(dt.Rows.Count > 0, dt, Nothing)
                        End If
                    End If
                Next

                Return Nothing

            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns the receipts of one month and year with fuel account statement columns attached.
        ''' The result is always a list, empty when nothing matches.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAño2(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As List(Of CLS_gMaestraInfo)
            Try
                Dim oCLS_MAESTRA As CLS_MAESTRA
                oCLS_MAESTRA = New CLS_MAESTRA()
                oCLS_MAESTRA.ConnectionString = ConnectionString
                HeaderTableName = oCLS_MAESTRA.GetHeaderTableName(BookName)
                Dim cfdRelacionadobooName As String = oCLS_MAESTRA.GetHeaderTableName("gComprobanteSATENC")
                Dim recibosSATBookName As String = oCLS_MAESTRA.GetHeaderTableName("gRecibosSAT")
                Dim EdoCuentaBookName As String = ""
                ' The statement book is chosen by comparing BookName with m_BookName. A match uses
                ' EstadoDeCuentaCombustible; anything else uses EstadoDeCuentaCombustibleSAT.
                If BookName = m_BookName Then
                    EdoCuentaBookName = oCLS_MAESTRA.GetHeaderTableName("EstadoDeCuentaCombustible")
                Else
                    EdoCuentaBookName = oCLS_MAESTRA.GetHeaderTableName("EstadoDeCuentaCombustibleSAT")
                End If
                Dim sbQuery As StringBuilder = New StringBuilder()

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim filtroAdicionalQuery As String = String.Format("Maestra.{0} IN ('Clientes','Recibos de Nómina')", FieldName.Origen)
                    Dim filtroAdicionalQueryP As String = String.Format("Maestra.{0} = 'Proveedores'", FieldName.Origen)
                    Dim sQuery As String
                    sQuery = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_userserie' and Estatus = 'A') and exists(select num_doc from Aud_UserSerie where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))
                    Dim res As Integer
                    res = CType(SqlHelper.ExecuteScalar(sQuery, PROCNASA.GLOBAL.CONFIG.SystemConnectionString), Integer)
                    If res > 0 Then filtroAdicionalQuery += String.Format(" and Maestra.{0} in (select UserSerie.Serie from Aud_UserSerie UserSerie where UserSerie.AsignadoAusuario = '{1}' and UserSerie.num_doc > 0)", FieldName.Serie, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))

                    If String.Compare(FieldName.Folio, "FolioSAT", True) <> 0 Then
                        sQuery = String.Format("if exists(select cve_bloq from dbconf_bloq where des_bloq = 'aud_usersucursal' and Estatus = 'A') and exists(select num_doc from Aud_UserSucursal where AsignadoAUsuario = '{0}' and num_doc > 0) select 1; else select 0;", EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))
                        res = CType(SqlHelper.ExecuteScalar(sQuery, PROCNASA.GLOBAL.CONFIG.SystemConnectionString), Integer)
                        If res > 0 Then filtroAdicionalQueryP += String.Format(" and Maestra.{0} in (select UserSucursal.Sucursal from Aud_UserSucursal UserSucursal where UserSucursal.AsignadoAusuario = '{1}' and UserSucursal.num_doc > 0)", FieldName.Sucursal, EscapeSqlLiteral(PROCNASA.GLOBAL.gUsuario.Iniciales))
                    End If

                    Dim filtroAdicional As String = String.Format(" AND (({0}) or ({1}))", filtroAdicionalQueryP, filtroAdicionalQuery)

                    Dim sbsQuery As StringBuilder = sbQuery
                    sbsQuery.AppendLine(String.Format("SELECT MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0}, MAESTRA.{1}, MAESTRA.{2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0}, MAESTRA.{1}, LOWER(MAESTRA.{2}) AS {2}, MAESTRA.{3}, MAESTRA.{4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0}, MAESTRA.{1},", FieldName.Total, FieldName.uuid))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0},", FieldName.AcuseCancelado))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0},", FieldName.Descuento))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0},MAESTRA.{1},", FieldName.ISHPorcentaje, FieldName.ISHImporte))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0},", FieldName.VersionCFDI))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0},", FieldName.FormaDePago))
                    sbsQuery.AppendLine(String.Format("MAESTRA.{0}", FieldName.MetodoDePago))
                    sbsQuery.AppendLine(String.Format(",MAESTRA.{0}", FieldName.MontoPago))
                    If IncludeXML Then sbsQuery.AppendLine(String.Format(",MAESTRA.{0}", FieldName.XML))

                    ' These columns are aliased with an ECC suffix so they do not collide with the
                    ' receipt's own UUID, SUBTOTAL and TOTAL. They are null when no statement row
                    ' matches.
                    sbsQuery.AppendLine(",ECCombustible.UUID as UUIDECC ,ECCombustible.TIPOOPERACION as TIPOOPERACIONECC,ECCombustible.NUMERODECUENTA as NUMERODECUENTAECC ,ECCombustible.SUBTOTAL as SUBTOTALECC,ECCombustible.TOTAL as TOTALECC")
                    ' The LEFT OUTER JOIN keeps receipts that have no statement row. If several
                    ' statement rows share one UUID, the receipt appears once per row. Mes is
                    ' compared as text and Anio as a quoted literal.
                    sbsQuery.AppendLine(String.Format("FROM {0} Maestra
                        LEFT OUTER JOIN {8} ECCombustible ON ECCombustible.UUID=Maestra.{9}
                        WHERE (MAESTRA.NUM_DOC > 0) AND ({4} = '{2}') AND ({3} = '{1}') AND ({5} IN ({6})){7}" , HeaderTableName, EscapeSqlLiteral(Mes), Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, QuoteSqlList(Origen), filtroAdicional, EdoCuentaBookName, FieldName.uuid))

                    sbsQuery = Nothing
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString, 900)
                    If dt  IsNot Nothing Then
                        If dt.Rows.Count > 0 Then return (From dr As DataRow In dt.Rows Select GetEntityObjects(dr, FieldName)).ToList()
                    End If
                End If

                Return New List(Of CLS_gMaestraInfo)()


            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Fetches one page of SAT receipts through the stored procedure, on the system connection
        ''' rather than ConnectionString. Returns the first result table, or null if the procedure
        ''' returns none.
        ''' </summary>
        Public Function Comprobantes_Sat_Paginado(Numero_pagina As String, TamañoPagina As String, Count As Integer, Fecha_inicial As Date, fecha_final As Date, origen As String) As DataTable
            Try
                Using Conn As SqlConnection = New SqlConnection(CONFIG.SystemConnectionString), Com As SqlCommand = New SqlCommand("Csp_Comprobantes_Sat_Paginado", Conn)
                Dim Ds As DataSet = New DataSet()


                Ds = New DataSet()
                Com.CommandType = CommandType.StoredProcedure
                Com.CommandTimeout = 999

                Conn.Open()
                Com.Parameters.Clear()
                Com.CommandType = CommandType.StoredProcedure


                Com.Parameters.AddWithValue("@pag", Numero_pagina)
                Com.Parameters.AddWithValue("@tampag", TamañoPagina)
                Com.Parameters.AddWithValue("@count", Count)
                ' Dates are sent as month-first text, so the server must read them under a
                ' month-day-year date format.
                Com.Parameters.AddWithValue("@fhaini", Fecha_inicial.ToString("MM-dd-yyyy"))
                 Com.Parameters.AddWithValue("@fhafin", fecha_final.ToString("MM-dd-yyyy"))
                Com.Parameters.AddWithValue("@Origen", origen)
                Using Da As SqlDataAdapter = New SqlDataAdapter(Com)
                    Da.Fill(Ds)
                End Using
                ' If Fill throws, the Using blocks still release the connection and command.
                Conn.Close()

                If (Ds  IsNot Nothing)  AndAlso  (Ds.Tables.Count > 0) Then return Ds.Tables(0)
                End Using




            Catch ex As Exception
                ' Only the message is kept; the original exception type and stack are lost.
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' The transferred and withheld taxes of the documents invoiced between the two dates, one row
        ''' per document and tax: ID (the master document), IMP (the tax, withheld ones as "RET " and the
        ''' tax) and IMPORTE (their sum).
        ''' </summary>
        Public Function GetTaxes(FechaInicial As Date, FechaFinal As Date) As DataTable
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim master As String = maestra.GetHeaderTableName(BookName)
            Dim comprobante As String = maestra.GetHeaderTableName("gComprobanteENC")
            Dim query As New StringBuilder
            For Each book As String In {"gTraslados", "gRetenciones"}
                If query.Length > 0 Then query.AppendLine("UNION ALL")
                query.AppendLine(String.Format("SELECT C.IdgMaestra AS ID, {0}T.impuesto AS IMP, SUM(T.importe) AS IMPORTE", If(book = "gRetenciones", "'RET ' + ", "")))
                query.AppendLine(String.Format("FROM {0} T INNER JOIN {1} C ON C.NUM_DOC = T.IdComprobante INNER JOIN {2} M ON M.NUM_DOC = C.IdgMaestra",
                                               maestra.GetHeaderTableName(book), comprobante, master))
                query.AppendLine(String.Format("WHERE T.NUM_DOC > 0 AND M.NUM_DOC > 0 AND M.{0} BETWEEN @FechaInicial AND @FechaFinal GROUP BY C.IdgMaestra, T.impuesto", FieldName.FechaFacturacion))
            Next
            Return SqlHelper.ExecuteDatatable(query.ToString(), New Hashtable From {{"@FechaInicial", FechaInicial}, {"@FechaFinal", FechaFinal}}, ConnectionString, 900)
        End Function

        ''' <summary>
        ''' The master record of a UUID read on the given connection under the given field names (the SAT
        ''' book's data class passes its own), its SAT status among them; Nothing when no row holds the UUID.
        ''' </summary>
        Public Function GetEntityObjectsByUUID_Estatus(UUID As String, FieldName As CLS_gMaestraInfo.FieldNames, conn As String) As CLS_gMaestraInfo
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = conn}
            Dim table As String = maestra.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(table) Then Return Nothing
            Dim rows As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} = @UUID", table, FieldName.UUID), New Hashtable From {{"@UUID", UUID}}, conn, 0)
            If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return Nothing
            Return GetEntityObjects(rows.Rows(0), FieldName)
        End Function

    End Class
End Namespace
