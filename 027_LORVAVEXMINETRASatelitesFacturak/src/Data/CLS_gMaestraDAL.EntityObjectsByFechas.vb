' Reads rows from a header table, one row per comprobante, and maps them to CLS_gMaestraInfo
' objects, either singly by UUID or as lists by timbrado date range or by month and year. Each
' public method first asks CLS_MAESTRA.GetHeaderTableName for the table behind a book name and
' stores it in strHeaderTable. It then builds SQL text with inline literals, runs it through
' SqlHelper or a transaction, and hands each DataRow to GetEntityObjects. Text values are embedded
' with apostrophes doubled, and dates are embedded as yyyy/MM/dd strings. Because strHeaderTable
' is an instance field overwritten by every call, calls made at the same time on one instance
' share it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace Data
Partial Public Class CLS_gMaestraDAL

#Region "Fields"

    ''' <summary>
    ''' Table name resolved by the most recent lookup; every method reassigns it before building its
    ''' query, so its value between calls reflects only the last method run.
    ''' </summary>
    Private strHeaderTable As String
    Private intContabilidadId As Integer
    ''' <summary>
    ''' Connection string handed to CLS_MAESTRA for the table-name lookup; the queries themselves
    ''' run against the ConnectionString member.
    ''' </summary>
    Private strConnectionString As String
    ''' <summary>
    ''' Format template for the header-table select: index 0 receives strHeaderTable, and callers
    ''' append a where clause that uses indexes 1 and up.
    ''' </summary>
    Private BaseSelect As String

#End Region

    ''' <summary>
    ''' Looks up and queries inside the caller's transaction, so a row inserted earlier in that same
    ''' transaction can be found. Only the first matching row is mapped.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(UUID As String, Transaction As CLS_SqlCommandWithTransaction) As CLS_gMaestraInfo
        Dim cls_eBOOK As New CLS_MAESTRA With {.ConnectionString = strConnectionString}

        ' The table name is resolved through the same transaction before the query that depends on
        ' it.
        strHeaderTable = cls_eBOOK.GetHeaderTableName(BookName, Transaction)

        If Not String.IsNullOrEmpty(Me.strHeaderTable) Then
            ' Apostrophes in the UUID are doubled so it stays one SQL string literal, and a
            ' Nothing UUID becomes an empty literal. Example: "a'b" becomes 'a''b'.
            Dim strSQL As String = String.Format(BaseSelect & " where {1} = '{2}'", strHeaderTable, FieldName.uuid, If(UUID, String.Empty).Replace("'", "''"))
            Dim dt As DataTable = Transaction.ExecuteDatable(strSQL)

            ' A null or empty result falls through to the Nothing return, so callers must test for
            ' Nothing rather than catch an exception.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return GetEntityObjects(dt.Rows(0))
            End If
        End If

        ' Reached both when the header table name is empty and when no row matches.
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs outside any transaction on its own connection. Only the first matching row is mapped.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(UUID As String, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
        Try
            Dim cls_eBOOK As New CLS_MAESTRA With {.ConnectionString = strConnectionString}

            strHeaderTable = cls_eBOOK.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(Me.strHeaderTable) Then
                ' The optional third argument 0 is passed through to SqlHelper unchanged.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format(BaseSelect & " where {1} = '{2}'", strHeaderTable, FieldName.uuid, If(UUID, String.Empty).Replace("'", "''")), ConnectionString, 0)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return GetEntityObjects(dt.Rows(0))
                End If

                ' When the table name is empty, execution leaves the Try without a Return, so the
                ' function still yields Nothing, its default value.
                Return Nothing
            End If
        Catch ex As Exception
            ' Rethrowing wraps only the message, so callers always receive a plain Exception
            ' rather than the original exception type.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the ID column of the header row whose uuid matches, or 0 when the header table name
    ''' is empty.
    ''' </summary>
    Public Function GetComprobanteId(UUID As String) As Integer
        Try
            Dim cls_eBOOK As New CLS_MAESTRA With {.ConnectionString = strConnectionString}

            strHeaderTable = cls_eBOOK.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(Me.strHeaderTable) Then
                ' CInt converts the scalar result. If the lookup yields Nothing, VB converts it to
                ' 0, so 0 can mean either that nothing was found or a real ID of 0.
                Dim intComprobante As Integer = CInt(SqlHelper.ExecuteScalar(String.Format("SELECT ID FROM {0} WHERE {1} = '{2}'", strHeaderTable, FieldName.uuid, If(UUID, String.Empty).Replace("'", "''")), ConnectionString, 0))

                Return intComprobante
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        ' Also the result when GetHeaderTableName returns an empty name.
        Return 0
    End Function

    ''' <summary>
    ''' Lists every row whose FechaTimbrado lies between the two dates, both ends included, using
    ''' the BookTimbradoEmitidos book rather than BookName.
    ''' </summary>
    Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date) As List(Of CLS_gMaestraInfo)
        Try
            Dim cls_eBOOK As New CLS_MAESTRA With {.ConnectionString = strConnectionString}

            ' Unlike the UUID lookups, this method does not check for an empty table name before
            ' querying, so an empty name reaches the SQL text.
            strHeaderTable = cls_eBOOK.GetHeaderTableName(BookTimbradoEmitidos) 'BookName se puede aplicar aquí

            ' In a custom .NET date format, "/" is the current culture's date separator, so the
            ' literal follows the thread culture. Example: 5 March 2024 becomes 2024/03/05 where
            ' the separator is a slash.
            Dim strFechaInicial As String = FechaInicial.ToString("yyyy/MM/dd")
            Dim strFechaFinal As String = FechaFinal.ToString("yyyy/MM/dd")
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format(BaseSelect & " where {1} between '{2}' and  '{3}' ", strHeaderTable, FieldName.FechaTimbrado, strFechaInicial, strFechaFinal), ConnectionString)

            ' Rows are mapped in the order the query returns them; no ORDER BY is added.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim lstGMaestraInfo As New List(Of CLS_gMaestraInfo)
                For Each dr As DataRow In dt.Rows
                    lstGMaestraInfo.Add(GetEntityObjects(dr))
                Next
                Return lstGMaestraInfo
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        ' No rows gives Nothing, not an empty list.
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the raw DataTable for a report that joins the header table to a stamp table and to
    ''' Receptores. Only rows whose stamp-table RFC equals the given RFC and whose FechaTimbrado
    ''' falls in the range are returned.
    ''' </summary>
    Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date, TipoComprobante As String, RFC As String) As DataTable
        Try
            Dim cls_eBOOK As New CLS_MAESTRA With {.ConnectionString = strConnectionString}

            strHeaderTable = cls_eBOOK.GetHeaderTableName(BookName)

            Dim strFechaInicial As String = FechaInicial.ToString("yyyy/MM/dd")
            Dim strFechaFinal As String = FechaFinal.ToString("yyyy/MM/dd")
            ' Only the exact text "EMITIDOS" picks Timbradas. Any other value, Nothing included,
            ' picks TimbradasRecibidas. Example: "RECIBIDOS" joins TimbradasRecibidas.
            Dim strTableName As String = IIf(TipoComprobante = "EMITIDOS", "Timbradas", "TimbradasRecibidas")
            ' The chosen stamp table fills index 1 and qualifies both the join key ID and the RFC
            ' filter. Rows without a matching Receptores entry are dropped by the inner join.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT Folio, Serie, {1}.RFC, Receptores.RazonSocial as Receptor, TipoComprobante, XML, Timbres.uuid, FechaTimbrado from {0} INNER JOIN {1} on {0}.ComprobanteReferencia = {1}.ID INNER JOIN Receptores on {0}.RFCReceptor = Receptores.RFC where FechaTimbrado between '{2}' and  '{3}' and {1}.RFC = '{4}'", strHeaderTable, strTableName, strFechaInicial, strFechaFinal, If(RFC, String.Empty).Replace("'", "''")), ConnectionString, 900)

            Return dt
        Catch ex As Exception
            ' The message prefix is added here; the original exception type is not kept.
            Throw New Exception("Error al obtener el reporte anual: " & ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Obtiene una colección de objetos con datos obtenidos del XML
    ''' </summary>
    ''' <param name="FechaInicial">Fecha de inicio del periodo</param>
    ''' <param name="FechaFinal">Fecha de fin del periodo</param>
    ''' <param name="FieldName">Filas de la tabla que se mostraran, no obtiene el FormatoPdf</param>
    ''' <param name="Origen">Origen del comprobante:  COMPRAS, 'Clientes','Proveedores','Recibos de Nómina'</param>
    Public Function GetEntityObjectsbyFechas2(FechaInicial As Date, FechaFinal As Date, FieldName As CLS_gMaestraInfo.FieldNames, Optional ByVal Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As List(Of CLS_gMaestraInfo)
        ' Selects an explicit column list, which leaves FormatoPdf out, and filters by both date
        ' range and Origen; each row is mapped with the same FieldName object that named the
        ' columns.
        Try
            Dim cls_eBOOK As New CLS_MAESTRA With {.ConnectionString = strConnectionString}

            strHeaderTable = cls_eBOOK.GetHeaderTableName(BookTimbradoEmitidos) 'BookName se puede aplicar aquí

            If Not String.IsNullOrEmpty(Me.strHeaderTable) Then
                Dim vSql As System.Text.StringBuilder
                vSql = New System.Text.StringBuilder
                ' Each fragment goes on its own line, so the commas written at the end of each
                ' fragment are all that separate the columns.
                vSql.AppendLine(String.Format("Select {0},{1},{2},{3},{4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                vSql.AppendLine(String.Format("{0},{1},{2},{3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                vSql.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                vSql.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                vSql.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                vSql.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                vSql.AppendLine(String.Format("{0},{1},", FieldName.Total, FieldName.uuid))
                vSql.AppendLine(String.Format("{0},", FieldName.AcuseCancelado))
                vSql.AppendLine(String.Format("{0},", FieldName.Descuento))
                vSql.AppendLine(String.Format("{0},{1},", FieldName.ISHPorcentaje, FieldName.ISHImporte))
                vSql.AppendLine(String.Format("{0},", FieldName.VersionCFDI))
                vSql.AppendLine(String.Format("{0},", FieldName.FormaDePago))
                vSql.AppendLine(String.Format("{0},", FieldName.MetodoDePago))
                vSql.AppendLine(String.Format("{0},", FieldName.EstatusSAT))
                vSql.AppendLine(String.Format("{0},", FieldName.FechaIniSAT))
                vSql.AppendLine(String.Format("{0},", FieldName.FechaUltSAT))
                ' XML is the last column and carries no trailing comma, so the from clause that
                ' follows stays valid.
                vSql.AppendLine(String.Format("{0}", FieldName.XML))
                ' The business layer passes the origins unquoted, as in
                ' "Clientes,Proveedores,Recibos de Nómina". Each one is quoted here, so that
                ' BuildLiteralList keeps the spaces inside its name.
                If Not String.IsNullOrEmpty(Origen) AndAlso Not Origen.Contains("'") Then Origen = "'" & String.Join("','", Origen.Split(","c).Select(Function(o) o.Trim())) & "'"
                ' BuildLiteralList re-parses the quoted list and re-escapes every item, so an
                ' apostrophe inside a name is doubled. Example: 'Clientes','Proveedores' becomes
                ' IN ('Clientes','Proveedores'). An empty Origen falls back to the three default
                ' origins.
                vSql.AppendLine(String.Format("from {0} Where {1}  between '{2}' and  '{3}' and {4} IN ({5}) ", strHeaderTable, FieldName.FechaTimbrado, FechaInicial.ToString("yyyy/MM/dd"), FechaFinal.ToString("yyyy/MM/dd"), FieldName.Origen, BuildLiteralList(If(String.IsNullOrEmpty(Origen), "'Clientes','Proveedores','Recibos de Nómina'", Origen))))

                Dim dt As DataTable = SqlHelper.ExecuteDatatable(vSql.ToString, ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim lstGMaestraInfo As New List(Of CLS_gMaestraInfo)
                    For Each dr As DataRow In dt.Rows
                        ' The FieldName overload of GetEntityObjects is used here, matching the
                        ' reduced column list.
                        lstGMaestraInfo.Add(GetEntityObjects(dr, FieldName))
                    Next
                    Return lstGMaestraInfo
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same date-range query as the two-argument overload, but it uses BookName, and each row is
    ''' mapped with FieldName.
    ''' </summary>
    Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
        Try
            Dim cls_eBOOK As New CLS_MAESTRA With {.ConnectionString = strConnectionString}

            strHeaderTable = cls_eBOOK.GetHeaderTableName(BookName)

            Dim strFechaInicial As String = FechaInicial.ToString("yyyy/MM/dd")
            Dim strFechaFinal As String = FechaFinal.ToString("yyyy/MM/dd")
            ' As in the other range queries, the table name is not checked for emptiness first.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format(BaseSelect & " where {1} between '{2}' and  '{3}' ", strHeaderTable, FieldName.FechaTimbrado, strFechaInicial, strFechaFinal), ConnectionString)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim lstGMaestraInfo As New List(Of CLS_gMaestraInfo)
                For Each dr As DataRow In dt.Rows
                    lstGMaestraInfo.Add(GetEntityObjects(dr, FieldName))
                Next
                Return lstGMaestraInfo
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        ' No rows gives Nothing, not an empty list.
        Return Nothing
    End Function

    ''' <summary>
    ''' Obtener el periodo mensual de los facturas emitidas
    ''' </summary>
    ''' <param name="Mes">Mes del periodo</param>
    ''' <param name="Anio">Año del periodo</param>
    ''' <param name="IncludeXML">Indica si se debe obtener el valor del XML</param>
    Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, Optional ByVal Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As List(Of CLS_gMaestraInfo)
        Try
            Dim cls_eBOOK As New CLS_MAESTRA With {.ConnectionString = strConnectionString}

            strHeaderTable = cls_eBOOK.GetHeaderTableName(BookTimbradoEmitidos) 'BookName se puede aplicar aquí

            If Not String.IsNullOrEmpty(Me.strHeaderTable) Then
                ' Both filters start as "Origen IS NOT NULL", so extra conditions can always be
                ' joined with "and" and the final clause is well formed even when no restriction
                ' applies.
                Dim strSubtotalReemplazo As String = String.Format("{0} IS NOT NULL", FieldName.Origen)
                Dim strDecuentoReemplazo As String = String.Format("{0} IS NOT NULL", FieldName.Origen)

                ' The user's restriction flags are read from Usuarios on the system connection,
                ' not on the data connection. RestringirSerie adds a prefix match of Serie against
                ' the current user's Iniciales.
                If CInt(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) FROM Usuarios WHERE Iniciales = '{0}' AND RestringirSerie = 1", If([GLOBAL].gUsuario.Iniciales, String.Empty).Replace("'", "''")), [GLOBAL].CONFIG.SystemConnectionString)) > 0 Then
                    strSubtotalReemplazo = strSubtotalReemplazo & String.Format(" and {0} LIKE '{1}%'", FieldName.Serie, If([GLOBAL].gUsuario.Iniciales, String.Empty).Replace("'", "''"))
                End If

                ' RestringirRFC adds the same prefix match against RFCReceptor. Example: Iniciales
                ' "AB" with both flags set keeps only rows whose Serie and RFCReceptor both start
                ' with AB.
                If CInt(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) FROM Usuarios WHERE Iniciales = '{0}' AND RestringirRFC = 1", If([GLOBAL].gUsuario.Iniciales, String.Empty).Replace("'", "''")), [GLOBAL].CONFIG.SystemConnectionString)) > 0 Then
                    strDecuentoReemplazo = strDecuentoReemplazo & String.Format(" and {0} LIKE '{1}%'", FieldName.RFCReceptor, If([GLOBAL].gUsuario.Iniciales, String.Empty).Replace("'", "''"))
                End If

                ' Both groups are parenthesised and appended after the IN clause. With no flags
                ' set this adds only the two IS NOT NULL tests.
                Dim strTmp As String = String.Format(" and ({0}) and ({1})", strDecuentoReemplazo, strSubtotalReemplazo)

                ' Origen must arrive as a quoted list when names contain spaces, because
                ' BuildLiteralList drops whitespace outside quotes and this method does not add
                ' quotes as GetEntityObjectsbyFechas2 does.
                If String.IsNullOrEmpty(Origen) Then
                    Origen = "'Clientes','Proveedores','Recibos de Nómina'"
                End If

                Dim vSql As New System.Text.StringBuilder
                vSql.AppendLine(String.Format("Select {0},{1},{2},{3},{4},", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                vSql.AppendLine(String.Format("{0},{1},{2},{3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                vSql.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                ' Iva, and on the next lines Subtotal and Total, are multiplied by TipoDeCambio
                ' when Moneda is not MXN and keep their own column names, so GetEntityObjects
                ' reads peso amounts. Example: Total 100, Moneda USD, TipoDeCambio 17.5 gives
                ' 1750. A NULL Moneda takes the ELSE branch.
                vSql.AppendLine(String.Format("CASE WHEN {2} <> 'MXN' THEN {0} * {5} ELSE {0} END AS {0},{1},{2},{3},{4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago, FieldName.TipoDeCambio))
                vSql.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                vSql.AppendLine(String.Format("{0},CASE WHEN {5} <> 'MXN' THEN {1} * {3} ELSE {1} END AS {1},{2},{3},{4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina, FieldName.Moneda))
                vSql.AppendLine(String.Format("CASE WHEN {3} <> 'MXN' THEN {0} * {2} ELSE {0} END AS {0},{1},", FieldName.Total, FieldName.uuid, FieldName.TipoDeCambio, FieldName.Moneda))
                vSql.AppendLine(String.Format("{0},", FieldName.AcuseCancelado))
                vSql.AppendLine(String.Format("{0},", FieldName.Descuento))
                vSql.AppendLine(String.Format("{0},", FieldName.ISHPorcentaje))
                vSql.AppendLine(String.Format("{0},", FieldName.ISHImporte))
                vSql.AppendLine(String.Format("{0},", FieldName.VersionCFDI))
                vSql.AppendLine(String.Format("{0},", FieldName.FormaDePago))
                vSql.AppendLine(String.Format("{0},", FieldName.MontoPago))
                ' From here the separating comma leads each column instead of trailing it, so
                ' leaving XML out does not leave a dangling comma before the from clause.
                vSql.AppendLine(String.Format("{0}", FieldName.MetodoDePago))
                vSql.AppendLine(String.Format(",{0}", FieldName.EstatusSAT))
                ' When IncludeXML is False, the XML column is absent from the result table that
                ' GetEntityObjects receives.
                If IncludeXML Then
                    vSql.AppendLine(String.Format(",{0}", FieldName.XML))
                End If
                ' Mes is embedded as a quoted string and Anio as a bare number. Example: Mes "03",
                ' Anio 2024 gives Mes = '03' and Año = 2024.
                vSql.AppendLine(String.Format("from {0} Where {6} = '{1}' and {7} = {2} and {3} IN ({4}){5}", strHeaderTable, If(Mes, String.Empty).Replace("'", "''"), Anio, FieldName.Origen, BuildLiteralList(Origen), strTmp, FieldName.Mes, FieldName.Año))

                Dim dt As DataTable = SqlHelper.ExecuteDatatable(vSql.ToString, ConnectionString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim lstGMaestraInfo As New List(Of CLS_gMaestraInfo)

                    For Each dr As DataRow In dt.Rows
                        ' Rows are mapped with the overload that takes no FieldName, even though
                        ' the column list here differs from the one built in
                        ' GetEntityObjectsbyFechas2.
                        lstGMaestraInfo.Add(GetEntityObjects(dr))
                    Next

                    Return lstGMaestraInfo
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        ' No rows, or an empty table name, gives Nothing.
        Return Nothing

    End Function

    ''' <summary>
    ''' Turns a comma-separated list, in which items may be single-quoted with '' as an escaped
    ''' apostrophe, into SQL literals, each quoted and escaped. Values must not be Nothing, because
    ''' Values.Length is read. Both callers substitute a default list for an empty value before
    ''' calling.
    ''' </summary>
    Private Shared Function BuildLiteralList(Values As String) As String
        Dim items As New List(Of String)
        Dim current As New System.Text.StringBuilder
        Dim inQuotes As Boolean = False
        Dim i As Integer = 0

        ' Scans one character at a time, tracking whether it is inside quotes. Commas and spaces
        ' inside quotes stay part of the item.
        While i < Values.Length
            Dim c As Char = Values(i)
            If inQuotes Then
                If c = "'"c Then
                    ' A doubled apostrophe inside quotes yields one literal apostrophe, and the
                    ' index skips the second one. Example: 'O''Brien' yields O'Brien.
                    If i + 1 < Values.Length AndAlso Values(i + 1) = "'"c Then
                        current.Append("'"c)
                        i += 1
                    Else
                        inQuotes = False
                    End If
                Else
                    current.Append(c)
                End If
            ElseIf c = "'"c Then
                inQuotes = True
            ElseIf c = ","c Then
                ' A comma outside quotes ends the current item. A trailing comma therefore
                ' produces a final empty item.
                items.Add(current.ToString())
                current.Clear()
            ElseIf Not Char.IsWhiteSpace(c) Then
                ' Whitespace outside quotes is dropped entirely, so unquoted Recibos de Nómina
                ' becomes RecibosdeNómina.
                current.Append(c)
            End If
            i += 1
        End While
        ' The last item is added after the loop, so an empty input still produces one empty item
        ' and the result ''. An unterminated quote puts the rest of the text into the last item.
        items.Add(current.ToString())

        Dim result As New System.Text.StringBuilder
        For Each item As String In items
            If result.Length > 0 Then
                result.Append(","c)
            End If
            ' Apostrophes are doubled again on output, so 'O''Brien' round-trips unchanged, and
            ' 'Clientes', 'Proveedores' comes out as 'Clientes','Proveedores'.
            result.Append("'"c).Append(item.Replace("'", "''")).Append("'"c)
        Next

        Return result.ToString()
    End Function

End Class
End Namespace
