' Reads stored XML, cancellation-acknowledgement XML and payment data for comprobante records, and
' writes a reference value onto their header rows. Each method resolves physical table names at
' run time through a CLS_MAESTRA lookup, then builds SQL text or calls a stored procedure through
' SqlHelper with the class's ConnectionString. The GetXml and GetXmlAcuseCancelado families each
' have three overloads: by record info, by UUID plus book id, and by UUID alone. The middle
' overload falls back to the UUID-only one when the book id is not positive. QueryNormal and
' QueryDitalizador only return SQL text with @FECHA_INI and @FECHA_FIN placeholders for a caller
' to bind. GetPagoFacturasPUE and RemoverSeriePago change the DataTables the caller passes in and
' return those same tables.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Writes referencia into transact for every header row whose uuid is in the comma-separated
    ''' list. Any exception is passed on to the caller.
    ''' </summary>
    Public Function UpdateReferencia(ListaUUIDs As String, referencia As String) As Integer
        Try
            Dim ds As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' The target is always the header table resolved for the Comprobante code, not a book
            ' chosen by the caller.
            Dim HeaderTableName As String = ds.GetHeaderTableName(enumCodigosFacturak.Header.Comprobante)
            Dim bookTable As String = HeaderTableName
            Dim affectedR As Integer
            ' A Nothing referencia is written as an empty string, and single quotes are doubled so
            ' the value stays inside its SQL literal, e.g. ab'c becomes ab''c.
            Dim referenciaSql As String = If(referencia, String.Empty).Replace("'", "''")
            Dim query As String = $"update {bookTable} set transact = '{referenciaSql}' where uuid in ({ListaUUIDsSql(ListaUUIDs)})"
            ' Returns the row count reported by ExecuteNonQuery, that is, the header rows whose
            ' uuid matched the list.
            affectedR = SqlHelper.ExecuteNonQuery(query, ConnectionString)
            Return affectedR
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns a comma-separated UUID string into the body of a SQL IN list. Each item is trimmed of
    ''' spaces and of surrounding single quotes, any quote left inside is doubled, and the item is
    ''' wrapped in quotes. For example " a1, 'b2' ,c'3" gives 'a1','b2','c''3'. Nothing is read as
    ''' empty, and empty input or a trailing comma still yields a quoted empty item, so the list is
    ''' never syntactically empty.
    ''' </summary>
    Private Shared Function ListaUUIDsSql(ListaUUIDs As String) As String
        Dim valores As New List(Of String)
        For Each item As String In If(ListaUUIDs, String.Empty).Split(","c)
            Dim valor As String = item.Trim().Trim("'"c).Trim()
            valores.Add($"'{valor.Replace("'", "''")}'")
        Next
        Return String.Join(",", valores)
    End Function


    ''' <summary>
    ''' Reads the generated XML by numeric record id from the header table of the record's own book.
    ''' Returns Nothing when no table name resolves for that book. Any other failure is rethrown as
    ''' a new exception whose message is the Spanish prefix plus the original message, without the
    ''' original kept as inner exception.
    ''' </summary>
    Public Function GetXml(ComprobanteInfo As CLS_ComprobanteInfo) As String
        Try
            Dim ds As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            Dim HeaderTableName As String = ds.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
            Dim bookTable As String = HeaderTableName
            If Not String.IsNullOrWhiteSpace(bookTable) Then
                ' ExecuteScalar yields an Object that is converted to String on return; Id is
                ' inserted as an unquoted number.
                Return SqlHelper.ExecuteScalar($"select SrvFacturak_genxml from {bookTable} where id = {ComprobanteInfo.Id}", ConnectionString)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception($"Error al Generar El Xml.  {ex.Message}")
        End Try
    End Function


    ''' <summary>
    ''' Reads the generated XML by UUID from the header table of a given book.
    ''' </summary>
    Public Function GetXml(UUID As String, BookId As Integer) As String
        Try
            ' The required-UUID exception is raised inside the Try, so callers receive it with the
            ' common error prefix added.
            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception("El valor de Uuid es obligatorio")
            End If

            ' A book id of zero or less sends the search to the UUID-only overload. Its errors
            ' also pass through this Catch, so the prefix appears twice, e.g. "Error al Generar El
            ' Xml.  Error al Generar El Xml.  " followed by the SQL message.
            If BookId <= 0 Then
                Return GetXml(UUID)
            End If

            Dim ds As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            Dim HeaderTableName As String = ds.GetHeaderTableName(BookId)
            Dim bookTable As String = HeaderTableName
            ' Unlike the record-info overload, an unresolved table name is an error here rather
            ' than a Nothing result.
            If String.IsNullOrWhiteSpace(bookTable) Then
                Throw New Exception($"No fué posible obtener el nombre del libro {BookName} con id {BookId}")
            End If

            Dim uuidSql As String = UUID.Replace("'", "''")
            Return SqlHelper.ExecuteScalar($"select SrvFacturak_genxml from {bookTable} where uuid = '{uuidSql}'", ConnectionString)
        Catch ex As Exception
            Throw New Exception($"Error al Generar El Xml.  {ex.Message}")
        End Try
    End Function


    ''' <summary>
    ''' Searches by UUID alone across the header and detail comprobante views, using one SQL batch
    ''' sent as a single scalar query.
    ''' </summary>
    Public Function GetXml(UUID As String) As String
        Try
            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception("El valor de Uuid es obligatorio")
            End If

            Dim uuidSql As String = UUID.Replace("'", "''")

            ' The batch first checks whether the header view has a non-null xstr for the UUID. If
            ' so it returns that value; otherwise it returns xstr from the detail view. The IF
            ' subquery must give at most one row, since SQL Server rejects a scalar comparison
            ' against several values.
            Dim xml As String = SqlHelper.ExecuteScalar(String.Empty &
                $"if (select  xstr from {Views.Header_Comprobantes} where uuid = '{uuidSql}' ) is not null begin {vbCrLf}" &
                 $"select xstr from {Views.Header_Comprobantes} where uuid = '{uuidSql}' {vbCrLf}" &
                 $"end{vbCrLf}" &
                 $"else{vbCrLf}" &
                 $"begin{vbCrLf}" &
                 $"select  xstr  from {Views.Detail_Comprobantes} where uuid = '{uuidSql}' {vbCrLf}" &
                 $"end{vbCrLf}", ConnectionString)

            Return xml
        Catch ex As Exception
            Throw New Exception($"Error al Generar El Xml.  {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as the record-info GetXml, but it reads the cancellation acknowledgement column
    ''' and maps a database NULL to Nothing.
    ''' </summary>
    Public Function GetXmlAcuseCancelado(ComprobanteInfo As CLS_ComprobanteInfo) As String
        Try
            Dim ds As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            Dim HeaderTableName As String = ds.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
            Dim bookTable As String = HeaderTableName
            If Not String.IsNullOrWhiteSpace(bookTable) Then
                Dim xml As Object = SqlHelper.ExecuteScalar($"select SrvFacturak_genxml_Cancelado from {bookTable} where id = {ComprobanteInfo.Id}", ConnectionString)
                ' IsDBNull catches a row whose column is NULL; only a present value goes through
                ' CStr.
                Return If(IsDBNull(xml), Nothing, CStr(xml))
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception($"Error al Generar El Xml Acuse de Cancelado.  {ex.Message}")
        End Try
    End Function


    ''' <summary>
    ''' Mirrors GetXml(UUID, BookId) for the cancellation column, including the fallback for
    ''' non-positive book ids and the doubled prefix on errors from that fallback.
    ''' </summary>
    Public Function GetXmlAcuseCancelado(UUID As String, BookId As Integer) As String
        Try
            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception("El valor de Uuid es obligatorio")
            End If

            If BookId <= 0 Then
                Return GetXmlAcuseCancelado(UUID)
            End If

            Dim ds As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            Dim HeaderTableName As String = ds.GetHeaderTableName(BookId)
            Dim bookTable As String = HeaderTableName
            If String.IsNullOrWhiteSpace(bookTable) Then
                Throw New Exception($"No fué posible obtener el nombre del libro {BookName} con id {BookId}")
            End If

            Dim uuidSql As String = UUID.Replace("'", "''")
            Dim xml As Object = SqlHelper.ExecuteScalar($"select SrvFacturak_genxml_Cancelado from {bookTable} where uuid = '{uuidSql}'", ConnectionString)
            Return If(IsDBNull(xml), Nothing, CStr(xml))
        Catch ex As Exception
            Throw New Exception($"Error al Generar El Xml Acuse de Cancelado.  {ex.Message}")
        End Try
    End Function


    Public Function GetXmlAcuseCancelado(UUID As String) As String
        Try
            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception("El valor de Uuid es obligatorio")
            End If

            Dim uuidSql As String = UUID.Replace("'", "''")

            ' The view is chosen by whether the header view has a non-null xstr, not by whether a
            ' cancellation XML exists. A header row with xstr but a NULL cancellation column
            ' therefore returns NULL, which becomes Nothing, and the detail view is not consulted.
            Dim xml As Object = SqlHelper.ExecuteScalar(String.Empty &
                $"if (select  xstr from {Views.Header_Comprobantes} where uuid = '{uuidSql}' ) is not null begin {vbCrLf}" &
                 $"select SrvFacturak_genxml_Cancelado from {Views.Header_Comprobantes} where uuid = '{uuidSql}' {vbCrLf}" &
                 $"end{vbCrLf}" &
                 $"else{vbCrLf}" &
                 $"begin{vbCrLf}" &
                 $"select  SrvFacturak_genxml_Cancelado  from {Views.Detail_Comprobantes} where uuid = '{uuidSql}' {vbCrLf}" &
                 $"end{vbCrLf}", ConnectionString)
            Return If(IsDBNull(xml), Nothing, CStr(xml))
        Catch ex As Exception
            Throw New Exception($"Error al Generar El Xml Acuse de Cancelado.  {ex.Message}")
        End Try
    End Function


    ''' <summary>
    ''' Runs a query joining invoice headers, their details, and payment-complement related
    ''' documents and headers, returning rows with saldo and payment date. Only the customer RFC
    ''' comes from the argument; the serie and folio variables are fixed in the batch text. Returns
    ''' Nothing when no header table resolves or no rows come back, and rethrows errors keeping only
    ''' their message.
    ''' </summary>
    Public Function GetAyudaPagosCancelados(RFCCliente As String) As DataTable
        Try
            Dim ds As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim HeaderTableName As String = ds.GetHeaderTableName(enumCodigosFacturak.Header.Comprobante)
            Dim DetailTable As String = ds.GetHeaderTableName(enumCodigosFacturak.Header.Detalles)
            Dim BookRecepcionPagos As String = ds.GetHeaderTableName(CLS_RecepcionPagosDAO.BookName2)


            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' The RFC, with quotes doubled, goes into the DECLARE of @pcli, and the WHERE
                ' clause compares against that variable.
                Dim rfcSql As String = If(RFCCliente, String.Empty).Replace("'", "''")
                ' Lines starting with -- are T-SQL comments sent with the batch and do not affect
                ' the result.
                Dim str As StringBuilder = New StringBuilder($"--query que me ayuda a solucionar el problema de la siguiente factura la cual ahora se esta anulando y se pagn los docuentnos en parcialidades despues{vbCrLf}")
                str.AppendLine("--de cancelado el pago y se ocupa que con esto se evalue")
                str.AppendLine("--y regresar la ultima parcialidad asi como el saldo real que se queda  ya que se cancelaria la parte antes del saldado por el cliente y se subiria el pago despues y se busca")
                str.AppendLine("--la ultima parcialidad asi como el restante real para poder pagarlo por la parte de recepcion de pagos.")
                str.AppendLine()
                str.AppendLine("--query que me ayuda a solucionar el problema de la siguiente factura A00577365 la cual se subio anulada")
                str.AppendLine("--de cancelado el pago y se ocupa que con esto se evalue")
                str.AppendLine("--y regresar la ultima parcialidad asi como el saldo real que se queda")
                str.AppendLine()
                str.AppendLine($"declare @pcli  varchar(20)	= '{rfcSql}'	--rfc del cliente")
                str.AppendLine("declare @pser varchar(10)		= 'A'		-- serie a la que le hicieron el pago")
                str.AppendLine("declare @pfol varchar(25)	= '00577365'		-- folio de la factura la cual se requiere se evalue")
                str.AppendLine()
                str.AppendLine("SELECT")
                str.AppendLine("hc.serie as SerieFac")
                str.AppendLine(",hc.folio as FolioFac")
                str.AppendLine(",hc.id as idnum")
                str.AppendLine(",dc.uuid as uuidDoctoRelacionado")
                str.AppendLine(",HP.folio as FolioPago")
                str.AppendLine(",dr.iddetalle")
                str.AppendLine(",dr.saldo as saldo")
                str.AppendLine(",hp.fecha_pago")
                str.AppendLine(",dr.IdComprobante")
                str.AppendLine(",hc.idcliente")
                str.AppendLine(",hc.rfccliente")
                str.AppendLine(",hc.fecha_timbrado")
                ' with(nolock) reads without shared locks, so rows from uncommitted transactions
                ' can appear in the result.
                str.AppendLine($"from {HeaderTableName} hc with(nolock)")
                str.AppendLine($"inner join {DetailTable} dc with(nolock)")
                str.AppendLine("ON hc.id = dc.idcomprobante")
                ' DR joins to the invoice through idcfdrelacionado and hP to DR through iddoccomp.
                ' Together with the detail join, an invoice repeats once per pair of detail row
                ' and payment relation.
                str.AppendLine($"INNER JOIN  {Views.Complemento_Pago_DetalleRelacionado} DR WITH(nolock)")
                str.AppendLine("	ON hc.id = DR.idcfdrelacionado")
                str.AppendLine($"INNER JOIN  {Views.Complemento_Pago_Cabecera} hP WITH(NOLOCK)")
                str.AppendLine("	ON DR.iddoccomp = HP.id")
                str.AppendLine("where")
                ' Besides matching serie, folio and RFC, the header must have a non-zero total and
                ' a NULL todate, and its uuid must differ from the fixed all-zero value.
                str.AppendLine("hc.total <> 0")
                str.AppendLine("and hc.uuid <> '00000000-0000-0000-0000-000000000000'")
                str.AppendLine("and hc.todate is null")
                str.AppendLine("and hc.serie = @pser")
                str.AppendLine("and hc.folio = @pfol")
                str.AppendLine("and hc.rfccliente =@pcli")

                ' A Nothing table and an empty one both end at the Nothing return below.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(str.ToString, ConnectionString)
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        Return dt
                    End If
                End If
            End If
            Return Nothing
        Catch ex As Exception

            Throw New Exception(ex.Message)

        End Try
    End Function

    Public Function GetComprobantesTable3(Book_Name As String, Anio As Integer, Mes As Integer) As DataTable
        Try

            Dim DS As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim BookComprobante As String = DS.GetHeaderTableName(Book_Name)
            Dim BookComprobante_Detalles As String = DS.GetHeaderTableName(enumCodigosFacturak.Header.Detalles)

            Dim Buq_Params As New Hashtable

            With Buq_Params
                .Add("@Anio", Anio)
                .Add("@Mes", Mes)
            End With
            'Sub_SrvFacturak_Buqueda_Detalle_Venta_Facturas_Year_Month 
            Return SqlHelper.GetTableFromStoredProcedure("sub_SrvFacturak_Buqueda_Detalle_Venta_Facturas_Year_Month", Buq_Params, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Calls the same stored procedure with a user name and a date range instead of a year and
    ''' month.
    ''' </summary>
    Public Function GetComprobantesTable3(Book_Name As String, fini As String, ffin As String, usr As String) As DataTable
        Try
            Dim fecha_ini As Date
            Dim fecha_fin As Date

            ' An empty or Nothing fini leaves fecha_ini at its default and sends an empty string
            ' as @fini. CDate parses text with the current culture and throws on text it cannot
            ' read.
            If Not String.IsNullOrEmpty(fini) Then
                Dim dt_fini As Date = CDate(fini)
                fecha_ini = dt_fini
            End If
            If Not String.IsNullOrEmpty(ffin) Then
                Dim dt_ffin As Date = CDate(ffin)
                fecha_fin = dt_ffin
            End If

            Dim DS As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim BookComprobante As String = DS.GetHeaderTableName(Book_Name)
            Dim BookComprobante_Detalles As String = DS.GetHeaderTableName(enumCodigosFacturak.Header.Detalles)

            Dim Buq_Params As New Hashtable

            With Buq_Params
                .Add("@user_name", usr)
                ' Dates are sent as text in yyyyMMdd form followed by a fixed midnight time, so
                ' any time of day in the input is dropped.
                .Add("@fini", If(String.IsNullOrEmpty(fini), String.Empty, fecha_ini.ToString("yyyyMMdd 00:00:00")))
                .Add("@ffin", If(String.IsNullOrEmpty(ffin), String.Empty, fecha_fin.ToString("yyyyMMdd 00:00:00")))
            End With

            Return SqlHelper.GetTableFromStoredProcedure("sub_SrvFacturak_Buqueda_Detalle_Venta_Facturas_Year_Month", Buq_Params, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function QueryNormal() As String
        Dim ds As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim HeaderTableName As String = ds.GetHeaderTableName(enumCodigosFacturak.Header.Comprobante)
        Dim DetailTable As String = ds.GetHeaderTableName(enumCodigosFacturak.Header.Detalles)
        Dim Buq_DetailBookName As String = ds.GetHeaderTableName(CLS_RecepcionPagosDAO.BookName)
        Dim str As StringBuilder = New StringBuilder($"selecT id,serie,folio, uuid ,'{HeaderTableName}' as BookName,ISNULL(hc.transact,'')  as transact,rfccliente,@@servername as SERVERNAME , DB_NAME() as BASEDATOS,fecha_timbrado from {HeaderTableName} hc with(nolock)")
        str.AppendLine(String.Format("WHERE ((Fecha_Timbrado BETWEEN {0} AND {1} ) )", "@FECHA_INI", "@FECHA_FIN"))
        ' The two NOT IN subqueries exclude UUIDs already tied to a payment-reception record,
        ' through the detail table or the REP helper table, each joined to the payment-reception
        ' book by IdComprobante. Neither subquery may return NULL, because NOT IN against a NULL
        ' matches no row.
        str.AppendLine($"and hc.Uuid not in (SELECT DD.UUID FROM {DetailTable} DD WITH(nolock)")
        str.AppendLine($"inner join {Buq_DetailBookName} RV with(nolock) on DD.IdComprobante = RV.id )")
        str.AppendLine($"and hc.UUID not in (SELECT DD.iduuid FROM {enumCodigosFacturak.Ayudas.Ayuda_REPs_CFDIs} DD WITH(nolock)")
        str.AppendLine($"inner join {Buq_DetailBookName} RV with(nolock) on DD.IdComprobante = RV.id )")
        str.AppendLine("AND hc.TipoDeComprobante ='I' AND hc.Total > 0 and hc.serie <> 'ACL' AND UUID <> '00000000-0000-0000-0000-000000000000'")
        ' ISNULL turns a missing IdCliente into 0, so headers without a client fail the > 0 test.
        str.AppendLine("and ISNULL(hc.IdCLiente,0) > 0 and hc.todate is null")
        Dim s = str.ToString()
        Return s
    End Function

    ''' <summary>
    ''' Builds the same invoice filter as QueryNormal, limited to invoices that have a matching
    ''' digitizer helper entry, with the newest complement document first.
    ''' </summary>
    Public Function QueryDitalizador() As String
        Dim ds As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim HeaderTableName As String = ds.GetHeaderTableName(enumCodigosFacturak.Header.Comprobante)
        Dim DetailTable As String = ds.GetHeaderTableName(enumCodigosFacturak.Header.Detalles)
        Dim Buq_DetailBookName As String = ds.GetHeaderTableName(CLS_RecepcionPagosDAO.BookName)
        Dim AyudaDitalizador As String = ds.GetHeaderTableName(enumCodigosFacturak.Ayudas.Ayuda_Digitalizador)

        Dim str As StringBuilder = New StringBuilder($"selecT id,serie,folio, uuid ,'{HeaderTableName}' as BookName,ISNULL(hc.transact,'')  as transact,rfccliente,@@servername as SERVERNAME , DB_NAME() as BASEDATOS,fecha_timbrado from {HeaderTableName} hc with(nolock)")
        ' The parenthesized join nests the helper table, its complement-document link restricted
        ' to this header table, and a copy of the header table, then attaches the result to hc by
        ' serie and folio. The WHERE clause later requires ch.id to be non-null, so the LEFT JOIN
        ' filters like an inner join.
        str.AppendLine($"LEFT JOIN ({AyudaDitalizador} ch with(nolock) ")
        str.AppendLine($"INNER JOIN {enumCodigosFacturak.Header.Complemento_DOCUMENTO} cd WITH(nolock)")
        ' collate database_default puts both sides of each string comparison in one collation,
        ' since the columns and literals may differ in collation.
        str.AppendLine($"ON ch.idcomplementodocumento = cd.id and cd.tabla ='DBO.{HeaderTableName}' collate database_default")
        str.AppendLine("inner join ( select k.id, K.serie collate database_default as serie , K.folio  collate database_default as folio , K.uuid  collate database_default as uuid from " & HeaderTableName & " k with(nolock)) HV")
        str.AppendLine("on cd.idregistro = HV.id")
        ' Only helper rows with idestadoproceso 1 or 2 take part in the match.
        str.AppendLine("and CH.idestadoproceso IN (1,2)")
        ' A header with several matching helper rows appears once per match.
        str.AppendLine($") on ch.serie collate database_default = hc.serie and ch.folio collate database_default = hc.folio and ch.serie is not null")
        str.AppendLine(String.Format("WHERE ((Fecha_Timbrado BETWEEN {0} AND {1} ) )", "@FECHA_INI", "@FECHA_FIN"))
        str.AppendLine($"and hc.Uuid not in (SELECT DD.UUID FROM {DetailTable} DD WITH(nolock)")
        str.AppendLine($"inner join {Buq_DetailBookName} RV with(nolock) on DD.IdComprobante = RV.id )")
        str.AppendLine($"and hc.UUID not in (SELECT DD.iduuid FROM {enumCodigosFacturak.Ayudas.Ayuda_REPs_CFDIs} DD WITH(nolock)")
        str.AppendLine($"inner join {Buq_DetailBookName} RV with(nolock) on DD.IdComprobante = RV.id )")
        str.AppendLine("AND hc.TipoDeComprobante ='I' AND hc.Total > 0 and hc.serie <> 'ACL' AND UUID <> '00000000-0000-0000-0000-000000000000'")
        str.AppendLine("and ISNULL(hc.IdCLiente,0) > 0 and hc.todate is null and ch.id is not null")
        str.AppendLine("order by  ch.idcomplementodocumento desc")
        Dim s = str.ToString()
        Return s
    End Function
    Public Function GetPagoFacturasPUE(MetodoBusqueda As Integer, dt As DataTable, dt2 As DataTable, Buq_AnioxMes() As String, Buq_User_Fechas() As String) As DataTable
        Try
            ' dt2 belongs to the caller and is filled in place. Its columns are created only when
            ' it has none, so a table that already has a schema must contain the columns written
            ' below.
            If dt2.Columns.Count = 0 Then
                dt2.Columns.Add("ID_HeaderComprobante", GetType(String))
                dt2.Columns.Add("UUID_DOCUMENTO_RELACIONADO", GetType(String))
                dt2.Columns.Add("FOLIO_PAGO", GetType(String))
                dt2.Columns.Add("SALDO", GetType(Decimal))
                dt2.Columns.Add("SERIE_FACTURA", GetType(String))
                dt2.Columns.Add("FOLIO_FACTURA", GetType(String))
                dt2.Columns.Add("CHECKED", GetType(Boolean))
                dt2.Columns.Add("MONTO_PAGO", GetType(String))
                dt2.Columns.Add("FECHA_PAGO", GetType(String))
            End If



            Dim Buq_Where_Condition As String = String.Empty
            ' MetodoBusqueda 1 filters by a date range from the first two entries of
            ' Buq_User_Fechas, and 0 by the year and month in Buq_AnioxMes. Any other value adds
            ' no condition. CInt throws if the year or month text is not numeric.
            If MetodoBusqueda = 1 Then
                Buq_Where_Condition = String.Format("and ec.fecha_pago between '{0}' and '{1}'", Buq_User_Fechas(0).ToString.Replace("'", "''"), Buq_User_Fechas(1).ToString.Replace("'", "''"))
            End If
            If MetodoBusqueda = 0 Then
                Buq_Where_Condition = String.Format("and YEAR(ec.fecha_pago) = {0} and MONTH(ec.fecha_pago) = {1}", CInt(Buq_AnioxMes(0)), CInt(Buq_AnioxMes(1)))
            End If
            ' The transaction-detail rows returned here, keyed by ID_HeaderComprobante with the
            ' extra condition appended, drive the loop.
            Dim dtFacturas As DataTable = GetDBTable(CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA.Detalles_Transaccion, "ID_HeaderComprobante", Buq_Where_Condition)
            For Each Fila As DataRow In dtFacturas.Rows
                'condicion de descarte
                Dim Filas As DataRow() = dt2.Select(String.Format(" ID_HeaderComprobante = '{0}'", Fila("ID_HeaderComprobante")))
                If Not Filas Is Nothing Then
                    If Filas.Length > 0 Then
                        Continue For
                    End If
                End If

                'validar que no se repita
                Dim FacturaBusq As DataRow() = dt.Select(String.Format(" ID_HeaderComprobante = '{0}'", Fila("ID_HeaderComprobante")))
                If Not FacturaBusq Is Nothing Then
                    If FacturaBusq.Length > 0 Then
                        Dim nr As DataRow = dt2.NewRow
                        nr("ID_HeaderComprobante") = FacturaBusq(0)("ID_HeaderComprobante")
                        nr("FOLIO_PAGO") = FacturaBusq(0)(CLS_RecepcionPagosDAO.Columnas_Pagos_Data(3))
                        nr("SALDO") = FacturaBusq(0)(CLS_RecepcionPagosDAO.Columnas_Pagos_Data(7))
                        nr("CHECKED") = False
                        dt2.Rows.Add(nr)
                    End If
                End If
            Next


            ' The returned table is the same dt2 instance the caller passed in.
            Return dt2
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function RemoverSeriePago(dt As DataTable, dtPagos As DataTable) As DataTable
        Try
            Dim procesadas As Integer
            ' The loop bound is computed once. DataRow.Delete removes rows added since the last
            ' AcceptChanges from the collection at once and only marks other rows as deleted. The
            ' procesadas counter ends the loop when the visited count reaches the current row
            ' count.
            For contador As Integer = 0 To dt.Rows.Count - 1
                Dim Fila As DataRow = dt.Rows(contador)

                For Each filpagos As DataRow In dtPagos.Rows

                    ' A row is deleted when its ID_HeaderComprobante equals a payment row's
                    ' UUID_DOCUMENTO_RELACIONADO; Exit For stops at the first such match.
                    If Fila("ID_HeaderComprobante").ToString = filpagos("UUID_DOCUMENTO_RELACIONADO").ToString Then

                        Fila.Delete()
                        Exit For
                    End If
                Next
                procesadas += 1
                If procesadas >= dt.Rows.Count Then Exit For
            Next

            For Each filpagos As DataRow In dtPagos.Rows
                ' DataTable.Select returns only current rows, so rows deleted above are left
                ' alone. Each remaining row whose id matches a payment's ID_HeaderComprobante gets
                ' the column at position 8 of Columnas_Pagos_Data set to True.
                Dim Filas As DataRow() = dt.Select(String.Format("ID_HeaderComprobante='{0}'", filpagos("ID_HeaderComprobante")))
                If Filas.Length > 0 Then
                    For Each Fila As DataRow In Filas
                        Fila(CLS_RecepcionPagosDAO.Columnas_Pagos_Data(8)) = True
                    Next
                End If
            Next
            ' dt is changed in place and returned, and rows marked deleted stay in it until
            ' AcceptChanges is called.
            Return dt
        Catch ex As Exception

            Throw ex

        End Try
    End Function


End Class
