' Finds stored invoice records (comprobantes) by series and folio, UUID or num_doc, and maps the
' first matching row to a CLS_ComprobanteInfo through GetComprobante(DataRow). Some methods
' resolve one header table: they build a book name from a date and m_BookNamePrefix, or take the
' name from the caller, then ask CLS_MAESTRA.GetHeaderTableName for the table. Others read every
' active book from dbconf_bloq joined to dbmaestra and join one select per header table with UNION
' ALL. Every caller-supplied value goes into the SQL text through EscapeSqlValue. Most errors are
' rethrown as a new Exception whose message starts with a method prefix.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Partial Public Class CLS_ComprobanteDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Looks in the header tables of the single month given by Fecha. It returns Nothing when
        ''' no book or row matches, and it throws when SerieName is Nothing. An empty SerieName is
        ''' still searched and matches rows whose FolioSeries is null or empty.
        ''' </summary>
        Public Function GetComprobanteBySerieFolioFecha(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
            Dim Result As CLS_ComprobanteInfo = Nothing
            Try
                'Se recibió el serie y folio
                If SerieName IsNot Nothing Then
                    'Obtiene las tablas de encabezado de los books de aplica a facturación eléctronica
                    Dim sSQL As String = String.Format("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = 'eFact_Cfds{0}{1}' and b.estatus = 'A' order by b.cve_bloq desc", Fecha.Year, Fecha.Month.ToString.PadLeft(2, "0"))
                    ' The book description is eFact_Cfds followed by the year and the zero-padded
                    ' month. For example, 5 March 2024 gives eFact_Cfds202403. Only active ('A')
                    ' books with exactly that description are read. The left join keeps a book
                    ' that has no dbmaestra row, and its tab_enc is then DBNull.
                    Dim oTables As DataTable = SqlHelper.ExecuteDatatable(sSQL, ConnectionString)

                    Dim sSqlStatement As New StringBuilder

                    If oTables IsNot Nothing AndAlso oTables.Rows.Count > 0 Then
                        For Each oRow As DataRow In oTables.Rows
                            ' DBNull.ToString returns an empty string, so a book without a header
                            ' table adds no select.
                            If Not String.IsNullOrEmpty(oRow("tab_enc").ToString) = True Then
                                ' The separator goes only between selects, so the first select has
                                ' no leading UNION ALL.
                                If Not String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = True Then
                                    sSqlStatement.AppendLine("union all ")
                                End If
                                ' A null FolioSeries is compared as ''. FolioNumber is converted
                                ' to nvarchar after ISNULL(...,0), so the match is on text: a null
                                ' folio matches only '0'. The caller's folio must be in the same
                                ' text form as the converted column. Rows with num_doc of 0 or
                                ' less are excluded.
                                sSqlStatement.AppendLine(String.Format("select {0} from {1} where isnull({2}, '') = '{3}' and convert(nvarchar(50),isnull({4},0)) = '{5}' and num_doc > 0", GetComprobanteFieldList(False), oRow("tab_enc").ToString.Trim, "FolioSeries", EscapeSqlValue(SerieName), "FolioNumber", EscapeSqlValue(FolioNumber)))
                            End If
                        Next
                    End If

                    ' If no book had a header table, the statement is empty, no query runs and
                    ' Result stays Nothing.
                    If Not String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = True Then
                        Dim oData As DataTable = SqlHelper.ExecuteDatatable(sSqlStatement.ToString, ConnectionString)
                        If oData IsNot Nothing AndAlso oData.Rows.Count > 0 Then
                            ' Only the first returned row is used. The union has no ORDER BY, so
                            ' which of several matching rows comes first is up to the server.
                            Result = GetComprobante(oData.Rows(0))
                            ' Exit Try skips the rest of the block and goes to Return Result with
                            ' the mapped record.
                            Exit Try
                        End If
                    End If
                Else
                    ' This exception is raised inside the Try, so the Catch below wraps it, and
                    ' the caller sees it with the prefix added.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim StrEx As String = String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message)
                Console.WriteLine(StrEx)
                ' The new exception keeps only the message text. The original exception type and
                ' stack trace are not passed on, so callers can tell errors apart only by text.
                Throw New Exception(StrEx)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Searches one monthly header table for the caller's FolioSeries and FolioNumber. The
        ''' month comes from Fechafacturacion or, when that is omitted, from
        ''' ComprobanteInfo.InvoiceDate. It returns Nothing when no row matches.
        ''' </summary>
        Public Function GetComprobanteBySerieFolio(ComprobanteInfo As CLS_ComprobanteInfo, Optional Fechafacturacion As Date = Nothing) As CLS_ComprobanteInfo
            Dim Sqlstatement As String
            Dim dt As DataTable
            Dim dr As DataRow
            Dim ComprobanteInfoAux As CLS_ComprobanteInfo = Nothing
            Dim BookName As String
            Dim eBook As CLS_Conf_Bloq
            Dim BookId As Integer
            Try
                Dim nYear As String = Nothing
                Dim nMonth As String = Nothing
                ' An omitted Date parameter holds Date.MinValue, the same value as Nothing. In
                ' that case the invoice date decides the book.
                If Fechafacturacion <> Nothing Then
                    ' The "0#" pattern guarantees at least two digits, so a year such as 2024
                    ' stays "2024".
                    nYear = Format(Fechafacturacion.Year, "0#")
                    ' Months below 10 get a leading zero, so month 3 becomes "03" and month 11
                    ' stays "11". With year 2024, the book name is m_BookNamePrefix followed by
                    ' "202403".
                    nMonth = IIf(Fechafacturacion.Month < 10, $"0{Fechafacturacion.Month}", Fechafacturacion.Month.ToString)
                Else
                    nYear = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                    nMonth = IIf(ComprobanteInfo.InvoiceDate.Month < 10, $"0{ComprobanteInfo.InvoiceDate.Month}", ComprobanteInfo.InvoiceDate.Month.ToString)
                End If

                'Se obtiene el nombre del book de relación del serie y folio
                BookName = $"{m_BookNamePrefix}{nYear}{nMonth}"

                'Información del book
                eBook = New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                BookId = eBook.GetBookId(BookName)

                'Tablas del book
                Dim ebookHeader As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' The header table name returned here is placed straight into the FROM clause
                ' below.
                Dim BookTablename As String = ebookHeader.GetHeaderTableName(BookName)

                ' TOP 1 returns at most one row. ISNULL lets an empty or Nothing FolioSeries match
                ' rows whose series is null.
                Sqlstatement = $"select top 1 * from {BookTablename} where num_doc > 0 and (ISNULL(FolioSeries, '')='{EscapeSqlValue(ComprobanteInfo.FolioSeries)}') and(FolioNumber='{EscapeSqlValue(ComprobanteInfo.FolioNumber.ToString)}')"
                dt = SqlHelper.ExecuteDatatable(Sqlstatement, ConnectionString)

                'validamos si hay documento dado de alta con ese serie y folio
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    'Construyendo la información del comprobante 
                    ComprobanteInfoAux = GetComprobante(dr)
                    ' The result takes ComprobanteBookId from the caller's object, not from any
                    ' value read from the row.
                    ComprobanteInfoAux.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
                Return ComprobanteInfoAux
            Catch ex As Exception
                ' Unlike the union-based lookups, this catch writes nothing to the console before
                ' rethrowing.
                Throw New Exception($"CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Searches the header table of the InvoiceDate month for ComprobanteInfo.UUID. The book
        ''' name is built the same way as in the series and folio lookup above. It returns Nothing
        ''' when nothing matches.
        ''' </summary>
        Public Function GetComprobanteByUUID(ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
            Dim Sqlstatement As String
            Dim dt As DataTable
            Dim dr As DataRow
            Dim ComprobanteInfoAux As CLS_ComprobanteInfo = Nothing
            Dim BookName As String
            Dim eBook As CLS_Conf_Bloq
            Dim BookId As Integer
            Dim sYear, sMonth As String

            Try
                'Se obtiene el nombre del book del mes de la factura
                sYear = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                ' Pads the month to two digits, e.g. 7 becomes "07", so the book name always ends
                ' in a four-digit year plus two-digit month.
                sMonth = IIf(ComprobanteInfo.InvoiceDate.Month < 10, $"0{ComprobanteInfo.InvoiceDate.Month}", ComprobanteInfo.InvoiceDate.Month.ToString)
                BookName = $"{m_BookNamePrefix}{sYear}{sMonth}"

                'Información del book
                eBook = New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                BookId = eBook.GetBookId(BookName)

                'Tablas del book
                Dim ebookHeader As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim BookTablename As String = ebookHeader.GetHeaderTableName(BookName)

                ' Because of ISNULL, an empty or Nothing UUID on the input (escaped to '') matches
                ' rows whose UUID is null. All matching rows are returned, but only the first is
                ' mapped below.
                Sqlstatement = $"select * from {BookTablename} where(num_doc>0)and(ISNULL(UUID, '')='{EscapeSqlValue(ComprobanteInfo.UUID)}')"
                dt = SqlHelper.ExecuteDatatable(Sqlstatement, ConnectionString)

                'validamos si hay documento dado de alta con ese UUID
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    'Construyendo la información del comprobante 
                    ComprobanteInfoAux = GetComprobante(dr)
                    ' As in the series and folio lookup, the caller's ComprobanteBookId is copied
                    ' onto the result.
                    ComprobanteInfoAux.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
                Return ComprobanteInfoAux
            Catch ex As Exception
                Throw New Exception($"CLS_ComprobanteDAO.GetComprobanteByUUID: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Searches every active book at once, whatever its month, by running one union query over
        ''' all their header tables. It throws for an empty or Nothing UUID, and returns Nothing
        ''' when no table holds the UUID.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
            Dim Result As CLS_ComprobanteInfo = Nothing
            Try
                'Se recibió el uuid
                If Not String.IsNullOrEmpty(UUID) Then
                    'Obtiene las tablas de encabezado de los books de aplica a facturación eléctronica
                    Dim sSQL As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
                    ' LIKE 'eFact_Cfds%' takes every active book whose description starts with
                    ' eFact_Cfds. The ORDER BY only sets the order in which the selects are
                    ' written into the union.
                    Dim oTables As DataTable = SqlHelper.ExecuteDatatable(sSQL, ConnectionString)

                    Dim sSqlStatement As New StringBuilder

                    If oTables IsNot Nothing AndAlso oTables.Rows.Count > 0 Then
                        For Each oRow As DataRow In oTables.Rows
                            If Not String.IsNullOrEmpty(oRow("tab_enc").ToString) = True Then
                                If Not String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = True Then
                                    sSqlStatement.AppendLine("union all ")
                                End If
                                ' This is a plain equality test, so rows with a null UUID never
                                ' match, unlike the single-book UUID lookup above.
                                sSqlStatement.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), oRow("tab_enc").ToString.Trim, "UUID", EscapeSqlValue(UUID)))
                            End If
                        Next
                    End If

                    If Not String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = True Then
                        Dim oData As DataTable = SqlHelper.ExecuteDatatable(sSqlStatement.ToString, ConnectionString, 600)
                        If oData IsNot Nothing AndAlso oData.Rows.Count > 0 Then
                            Result = GetComprobante(oData.Rows(0))
                            Exit Try
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim StrEx As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(StrEx)
                Throw New Exception(StrEx)
            End Try
            Return Result
        End Function

        '' Función para la conciliación con la plataforma de NSuite
        '' buscando por el OPID que viene en el archivo, basicamente es la misma función anterior pero
        '' la busqueda usando un campo distinto al UUID
        Public Function GetComprobantebyOPID(ByVal OpID As String) As CLS_ComprobanteInfo
            ' Same pattern as the all-books UUID search, but the match is on num_doc.
            Dim Result As CLS_ComprobanteInfo = Nothing
            Try
                'Se recibió el OpID
                If Not String.IsNullOrEmpty(OpID) Then
                    'Obtiene las tablas de encabezado de los books de aplica a facturación eléctronica
                    Dim sSQL As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
                    Dim oTables As DataTable = SqlHelper.ExecuteDatatable(sSQL, ConnectionString)

                    Dim sSqlStatement As New StringBuilder

                    If oTables IsNot Nothing AndAlso oTables.Rows.Count > 0 Then
                        For Each oRow As DataRow In oTables.Rows
                            If Not String.IsNullOrEmpty(oRow("tab_enc").ToString) = True Then
                                If Not String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = True Then
                                    sSqlStatement.AppendLine("union all ")
                                End If
                                ' num_doc is compared against the quoted OpID text. Combined with
                                ' num_doc > 0, an OpID of "0" or a negative number can never
                                ' match.
                                sSqlStatement.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), oRow("tab_enc").ToString.Trim, "num_doc", EscapeSqlValue(OpID)))
                            End If
                        Next
                    End If

                    If Not String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = True Then
                        Dim oData As DataTable = SqlHelper.ExecuteDatatable(sSqlStatement.ToString, ConnectionString, 600)
                        If oData IsNot Nothing AndAlso oData.Rows.Count > 0 Then
                            Result = GetComprobante(oData.Rows(0))
                            Exit Try
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim StrEx As String = String.Format("CLS_ComprobanteDAO.GetComprobantebyOPID: {0}", ex.Message)
                Console.WriteLine(StrEx)
                Throw New Exception(StrEx)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Same all-books UUID search, but both the book query and the union query run through the
        ''' caller's CLS_SqlCommandWithTransaction instead of SqlHelper with ConnectionString. The
        ''' caller therefore owns that object's lifetime.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
            Dim Result As CLS_ComprobanteInfo = Nothing
            Try
                'Se recibió el uuid
                If Not String.IsNullOrEmpty(UUID) Then
                    'Obtiene las tablas de encabezado de los books de aplica a facturación eléctronica
                    Dim sSQL As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
                    ' The book list is read through the same transaction object, so both queries
                    ' use one command context.
                    Dim oTables As DataTable = Transaction.ExecuteDatable(sSQL)

                    Dim sSqlStatement As New StringBuilder

                    If oTables IsNot Nothing AndAlso oTables.Rows.Count > 0 Then
                        For Each oRow As DataRow In oTables.Rows
                            If Not String.IsNullOrEmpty(oRow("tab_enc").ToString) = True Then
                                If Not String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = True Then
                                    sSqlStatement.AppendLine("union all ")
                                End If
                                sSqlStatement.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), oRow("tab_enc").ToString.Trim, "UUID", EscapeSqlValue(UUID)))
                            End If
                        Next
                    End If

                    If Not String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = True Then
                        Dim oData As DataTable = Transaction.ExecuteDatable(sSqlStatement.ToString)
                        If oData IsNot Nothing AndAlso oData.Rows.Count > 0 Then
                            Result = GetComprobante(oData.Rows(0))
                            Exit Try
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim StrEx As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(StrEx)
                Throw New Exception(StrEx)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Searches only the header table of the named book for the UUID. It throws when either
        ''' argument is empty or the book has no header table, and returns Nothing when the table
        ''' lacks the UUID.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String, ByVal BookName As String) As CLS_ComprobanteInfo
            Dim Result As CLS_ComprobanteInfo = Nothing
            Try
                'Se recibió el uuid y el nombre del book
                If Not String.IsNullOrEmpty(UUID) AndAlso Not String.IsNullOrEmpty(BookName) Then
                    'Obtiene el nombre de la tabla de encabezado del book
                    Dim ebookHeader As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim BookTablename As String = ebookHeader.GetHeaderTableName(BookName)
                    ' An empty table name stops the lookup with a descriptive error, instead of
                    ' sending a query with no table.
                    If Not String.IsNullOrEmpty(BookTablename) Then
                        Dim sSqlStatement As New StringBuilder
                        sSqlStatement.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), BookTablename, "UUID", EscapeSqlValue(UUID)))

                        Dim oData As DataTable = SqlHelper.ExecuteDatatable(sSqlStatement.ToString, ConnectionString)
                        If oData IsNot Nothing AndAlso oData.Rows.Count > 0 Then
                            Result = GetComprobante(oData.Rows(0))
                            Exit Try
                        End If
                    Else
                        Throw New Exception($"No fue posible encontrar la tabla de encabezado del book {BookName}.")
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim StrEx As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(StrEx)
                Throw New Exception(StrEx)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Looks up one named book by series, folio and issuer RFC together. Two invoices with the
        ''' same series and folio but different EmisorRFC are therefore kept apart.
        ''' </summary>
        Public Function GetComprobanteBySerieFolio(ComprobanteInfo As CLS_ComprobanteInfo, Book_Name As String) As CLS_ComprobanteInfo
            Dim Sqlstatement As String
            Dim dt As DataTable
            Dim dr As DataRow
            Dim ComprobanteInfoAux As CLS_ComprobanteInfo = Nothing
            Dim eBook As CLS_Conf_Bloq
            Dim BookId As Integer
            Dim BookTablename As String

            Try
                ' A missing folio is rejected before any database work. This error is caught and
                ' rethrown below with the method prefix.
                If ComprobanteInfo.FolioNumber Is Nothing Then Throw New Exception("No recibí el numero de folio de la factura.")

                'Información del book
                eBook = New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                BookId = eBook.GetBookId(Book_Name)

                'Tablas del book
                Dim ebookHeader As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                BookTablename = ebookHeader.GetHeaderTableName(Book_Name)
                ' The series again treats null as ''. FolioNumber and EmisorRFC must match
                ' exactly, so a Nothing EmisorRFC (escaped to '') matches only rows with an empty
                ' RFC.
                Sqlstatement = $"select * from {BookTablename} where(num_doc>0)and(isnull(FolioSeries,'')='{EscapeSqlValue(ComprobanteInfo.FolioSeries)}')and(FolioNumber='{EscapeSqlValue(ComprobanteInfo.FolioNumber.ToString)}')and(EmisorRFC='{EscapeSqlValue(ComprobanteInfo.EmisorRFC)}')"
                ' This runs through the ExecuteDatatable inherited from CLS_BaseDataObject, not
                ' SqlHelper.
                dt = ExecuteDatatable(Sqlstatement, Nothing, Nothing)

                'validamos si hay documento dado de alta con ese serie y folio
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    'Construyendo la información del comprobante 
                    ComprobanteInfoAux = GetComprobante(dr)
                    ComprobanteInfoAux.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
                Return ComprobanteInfoAux
            Catch ex As Exception
                Throw New Exception($"CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Convenience overload that opens its own CLS_SqlCommandWithTransaction. The Using block
        ''' disposes it after the lookup returns or throws.
        ''' </summary>
        Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
            Using Transaction As New CLS_SqlCommandWithTransaction(ConnectionString)
                Return GetComprobanteByUuidFecha(UUID, Fecha, Transaction)
            End Using
        End Function

        ''' <summary>
        ''' Searches only the active books of Fecha's month for the UUID, using the caller's
        ''' transaction object for both queries.
        ''' </summary>
        Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As Date, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
            Dim Result As CLS_ComprobanteInfo = Nothing

            Try
                'Se recibió el uuid
                If Not String.IsNullOrEmpty(UUID) Then
                    'Obtiene las tablas de encabezado de los books de aplica a facturación eléctronica
                    Dim sSQL As String = $"select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds{Fecha.Year}{Fecha.Month.ToString.PadLeft(2, "0")}' and b.estatus = 'A' order by b.cve_bloq desc"
                    ' The pattern has no '%'. It therefore matches the one month's description,
                    ' e.g. eFact_Cfds202403 for March 2024, although in LIKE the underscore
                    ' matches any single character.
                    Dim oTables As DataTable = Transaction.ExecuteDatable(sSQL)

                    Dim sSqlStatement As New StringBuilder

                    If oTables IsNot Nothing AndAlso oTables.Rows.Count > 0 Then
                        For Each oRow As DataRow In oTables.Rows
                            If String.IsNullOrEmpty(oRow("tab_enc").ToString) = False Then
                                If String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = False Then
                                    sSqlStatement.AppendLine("union all ")
                                End If
                                ' The UUID must match exactly, so rows with a null UUID are
                                ' skipped. Rows with num_doc of 0 or less are excluded.
                                sSqlStatement.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), oRow("tab_enc").ToString.Trim, "UUID", EscapeSqlValue(UUID)))
                            End If
                        Next
                    End If

                    ' When the month has no active book with a header table, no query runs and
                    ' Nothing is returned.
                    If String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = False Then
                        Dim oData As DataTable = Transaction.ExecuteDatable(sSqlStatement.ToString)
                        If oData IsNot Nothing AndAlso oData.Rows.Count > 0 Then
                            Result = GetComprobante(oData.Rows(0))
                            Exit Try
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim StrEx As String = $"CLS_ComprobanteDAO.GetComprobanteByUuidFecha: {ex.Message}"
                Console.WriteLine(StrEx)
                Throw New Exception(StrEx)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Single named-book lookup that requires both the UUID and the EmisorRFC to match. The
        ''' caller's ComprobanteBookId is carried onto the result.
        ''' </summary>
        Public Function GetComprobanteByUUID(ComprobanteInfo As CLS_ComprobanteInfo, Book_Name As String) As CLS_ComprobanteInfo
            Dim Sqlstatement As String
            Dim dt As DataTable
            Dim dr As DataRow
            Dim ComprobanteInfoAux As CLS_ComprobanteInfo = Nothing
            Dim eBook As CLS_Conf_Bloq
            Dim BookId As Integer
            Dim BookTablename As String

            Try
                'Información del book
                eBook = New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                BookId = eBook.GetBookId(Book_Name)

                'Tablas del book
                Dim ebookHeader As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                BookTablename = ebookHeader.GetHeaderTableName(Book_Name)
                ' UUID is compared without ISNULL here, so a row with a null UUID is never found,
                ' whatever the input.
                Sqlstatement = $"select * from {BookTablename} where(num_doc>0)and(UUID='{EscapeSqlValue(ComprobanteInfo.UUID)}')and(EmisorRFC='{EscapeSqlValue(ComprobanteInfo.EmisorRFC)}')"
                dt = ExecuteDatatable(Sqlstatement, Nothing, Nothing)

                'validamos si hay documento dado de alta con ese UUID
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    'Construyendo la información del comprobante 
                    ComprobanteInfoAux = GetComprobante(dr)
                    ComprobanteInfoAux.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
                Return ComprobanteInfoAux
            Catch ex As Exception
                Throw New Exception($"CLS_ComprobanteDAO.GetComprobanteByUUID: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Lists invoices from every active book dated on or before FechaCorte. Each union part
        ''' returns the columns Fecha, Serie, Folio, EstaCancelado, RFC, RazonSocial, Total and
        ''' UUID. There is no Try, so database errors reach the caller unwrapped.
        ''' </summary>
        Public Function GetComprobantesHastaLaFecha(ByVal FechaCorte As Date) As DataTable
            Dim oDtResult As DataTable = Nothing

            'Obtiene las tablas de encabezado de los books de aplica a facturación eléctronica
            Dim sSQL As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
            ' Reads the same active-book list as the UUID search across all books.
            Dim oTables As DataTable = SqlHelper.ExecuteDatatable(sSQL, ConnectionString)

            Dim sSqlStatement As New StringBuilder

            ' Each book with a header table adds one aliased select, so every part of the union
            ' has the same column list and order.
            If oTables IsNot Nothing AndAlso oTables.Rows.Count > 0 Then
                For Each oRow As DataRow In oTables.Rows
                    If Not String.IsNullOrEmpty(oRow("tab_enc").ToString) = True Then
                        If Not String.IsNullOrEmpty(sSqlStatement.ToString.Trim) = True Then
                            sSqlStatement.AppendLine("union all ")
                        End If
                        ' Truncating InvoiceDate to midnight lets every invoice from the cut-off
                        ' day pass, including one issued late that day, which a plain comparison
                        ' against the midnight cut-off would drop. The cut-off goes to the server
                        ' as yyyyMMdd text, which does not depend on the server language.
                        sSqlStatement.AppendLine($"select InvoiceDate as Fecha, FolioSeries as Serie, FolioNumber as Folio, IsCancelled as EstaCancelado, ReceptorRFC as RFC, ReceptorName as RazonSocial, Total, UUID from {oRow("tab_enc").ToString.Trim} where dateadd(dd, datediff(dd, 0, invoicedate), 0) <= '{FechaCorte.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)}' and num_doc > 0")
                    End If
                Next
            End If

            oDtResult = Nothing
            ' With no header tables the statement stays empty, and Nothing is returned instead of
            ' an empty DataTable.
            If sSqlStatement.ToString.Trim <> String.Empty Then
                oDtResult = SqlHelper.ExecuteDatatable(sSqlStatement.ToString, ConnectionString)
            End If

            Return oDtResult
        End Function

        ''' <summary>
        ''' Prepares a value to sit inside single quotes in SQL text by doubling each quote. For
        ''' example, O'Neil becomes O''Neil.
        ''' </summary>
        Private Shared Function EscapeSqlValue(ByVal Value As Object) As String
            ' Nothing becomes an empty string, so a missing value is compared as '' in the queries
            ' above.
            If Value Is Nothing Then Return String.Empty
            Return Value.ToString.Replace("'", "''")
        End Function

    End Class
End Namespace
