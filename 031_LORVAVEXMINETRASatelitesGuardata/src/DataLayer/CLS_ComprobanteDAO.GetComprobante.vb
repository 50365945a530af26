' Maps a comprobante header row into a CLS_ComprobanteInfo and offers several lookups that return
' one comprobante or Nothing. Most lookups first read dbconf_bloq left-joined to dbmaestra for
' active blocks whose des_bloq starts with eFact_Cfds. They build one UNION ALL query over each
' block's tab_enc table, run it, and pass only the first returned row to GetComprobante(Row).
' GetComprobanteByBookIdNum_Doc reads a single dbENC table chosen by book number, and
' GetComprobante(ComprobanteInfo) gets its table from GetComprobanteAsTable. The search methods
' rethrow failures as a new Exception whose message has a method-name prefix, and they also write
' that message to the console.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Utils
Imports LORVAVEX.MINETRA.Global.Core

Namespace DataLayer

    Partial Public Class CLS_ComprobanteDAO
        Inherits CLS_BaseDataObject


        ''' <summary>
        ''' Columns are read by name, so a missing column throws. Only FechaActualizacionSAT,
        ''' EstatusSAT, EstatusRelacion, Sucursal and LugarExpedicion are first checked with
        ''' Columns.Contains. Columns read with a plain CType and no IsDBNull guard must hold a
        ''' value, or the cast throws: num_doc, FolioApprovalNumber, FolioApprovalYear, InvoiceDate,
        ''' fha_alta, OperationType, SerieId, OperationId, IsCancelled, SubTotal, IVA and Total.
        ''' Guarded properties keep whatever a new CLS_ComprobanteInfo gives them when the column is
        ''' DBNull.
        ''' </summary>
        Public Function GetComprobante(ByVal Row As DataRow) As CLS_ComprobanteInfo
            Try
                Dim Item As New CLS_ComprobanteInfo()
                ' num_doc becomes the Id. Every search query below also requires num_doc > 0, so
                ' rows from those searches always carry a positive Id.
                Item.Id = CType(Row("num_doc"), Integer)

                If Not IsDBNull(Row("cve_bloq")) Then
                    ' GetComprobante(ComprobanteInfo) overwrites this value afterwards, so there
                    ' the row's cve_bloq never reaches the caller.
                    Item.ComprobanteBookId = CType(Row("cve_bloq"), Integer)
                End If

                ' ToString on a DBNull value yields an empty string, so these string columns never
                ' throw on null and come out as "" instead.
                Item.Version = Row("version").ToString()
                Item.FolioApprovalNumber = CType(Row("FolioApprovalNumber"), Integer)
                Item.FolioApprovalYear = CType(Row("FolioApprovalYear"), Integer)
                Item.FolioSeries = Row("FolioSeries").ToString()
                If Not IsDBNull(Row("FolioNumber")) Then
                    Item.FolioNumber = CType(Row("FolioNumber"), String)
                End If
                Item.CertificateSerialNumber = Row("CertificateSerialNumber").ToString()
                Item.OriginalString = Row("OriginalString").ToString()
                Item.DigitalSeal = Row("DigitalSeal").ToString()
                ' The text is trimmed before the leading-character check below. As a result,
                ' whitespace in front of a "?" does not stop that "?" from being removed.
                Item.CFDXML = Row("CFDXML").ToString.Trim


                ' Only one leading "?" is dropped. For example, "?<Comprobante..." becomes
                ' "<Comprobante...", while "??<x" becomes "?<x".
                If Item.CFDXML.StartsWith("?") Then
                    Item.CFDXML = Item.CFDXML.Remove(0, 1)
                End If


                Item.InvoiceDate = CType(Row("InvoiceDate"), Date)
                Item.CreatedOn = CType(Row("fha_alta"), Date)
                Item.OperationType = CType(Row("OperationType"), Integer)
                Item.SerieId = CType(Row("SerieId"), Integer)

                If Not IsDBNull(Row("OperationBookId")) Then
                    Item.OperationBookId = CType(Row("OperationBookId"), Integer)
                End If

                Item.OperationId = CType(Row("OperationId"), Integer)

                If Not IsDBNull(Row("IsSent")) Then
                    Item.IsSent = CType(Row("IsSent"), Boolean)
                End If

                Item.Email = Row("Email").ToString()
                Item.IsCancelled = CType(Row("IsCancelled"), Boolean)
                ' IIf returns Nothing for a DBNull CancelledOn, and CType of Nothing to Date gives
                ' the default Date value. CancelledOn is therefore always assigned, unlike the
                ' guarded dates below.
                Item.CancelledOn = CType(IIf(Not IsDBNull(Row("CancelledOn")), Row("CancelledOn"), Nothing), Date)

                If Not IsDBNull(Row("IsCancelledSAT")) Then
                    Item.isCancelledSAT = CType(Row("IsCancelledSAT"), Boolean)
                End If

                ' This is a late-bound comparison of the column value against a Date.
                ' CancelledOnSAT is set only when the value is non-null, reads as a date and is
                ' strictly later than 1/1/1900. A stored 1/1/1900 or anything earlier is ignored.
                If Not IsDBNull(Row("CancelledOnSAT")) AndAlso IsDate(Row("CancelledOnSAT")) AndAlso Row("CancelledOnSAT") > #1/1/1900# Then
                    Item.CancelledOnSAT = CType(Row("CancelledOnSAT"), Date)
                End If

                ' A DBNull in IsProgramado or IsPaid maps to False instead of throwing.
                Item.IsProgramado = CType(IIf(Not IsDBNull(Row("IsProgramado")), Row("IsProgramado"), False), Boolean)
                Item.IsPaid = CType(IIf(Not IsDBNull(Row("IsPaid")), Row("IsPaid"), False), Boolean)

                ' Uses the same rule as CancelledOnSAT: PaidOn is only taken when it is a real
                ' date after 1/1/1900.
                If Not IsDBNull(Row("PaidOn")) AndAlso IsDate(Row("PaidOn")) AndAlso Row("PaidOn") > #1/1/1900# Then
                    Item.PaidOn = CType(Row("PaidOn"), Date)
                End If

                'Valores del DataSource de los programados
                Item.NumeroControl = Row("NoControl").ToString()
                Item.ReceptorRfc = Row("ReceptorRfc").ToString()
                Item.ReceptorName = Row("ReceptorName").ToString()
                ' SubTotal, IVA and Total are required decimals. The retained IVA and ISR amounts
                ' below are optional.
                Item.SubTotal = CType(Row("SubTotal"), Decimal)
                Item.Iva = CType(Row("IVA"), Decimal)

                If Not IsDBNull(Row("IvaRetenido")) Then
                    Item.IvaRetenido = CType(Row("IvaRetenido"), Decimal)
                End If

                If Not IsDBNull(Row("IsrRetenido")) Then
                    Item.IsrRetenido = CType(Row("IsrRetenido"), Decimal)
                End If

                Item.Total = CType(Row("Total"), Decimal)
                ' The stored UUID is trimmed here. GetComprobanteByUUID, however, compares the
                ' untrimmed column value in SQL.
                Item.UUID = Row("UUID").ToString.Trim
                'NOV/18 F/UUID
                If Not IsDBNull(Row("FechaTimbrado")) Then
                    Item.FechaTimbrado = CType(Row("FechaTimbrado"), Date)
                End If

                '26 DE JUNIO DEL 2010
                Item.EmisorClave = Row("EmisorClave").ToString.Trim
                Item.EmisorRFC = Row("EmisorRFC").ToString.Trim
                Item.EmisorName = Row("EmisorName").ToString.Trim
                ' An empty or null Moneda, or exactly "PESOS", becomes "MXN"; anything else is
                ' kept untrimmed and case as stored. For example, "PESOS" gives "MXN", "USD" stays
                ' "USD", and "pesos" stays "pesos".
                Item.Moneda = CType(IIf(String.IsNullOrEmpty(Row("Moneda").ToString) OrElse Row("Moneda").ToString = "PESOS", "MXN", Row("Moneda").ToString()), String)
                If Not IsDBNull(Row("Paridad")) Then
                    Item.Paridad = CType(Row("Paridad"), Decimal)
                End If
                '15 DE DICIEMBRE DE 2011
                If Not IsDBNull(Row("Departamento")) Then
                    Item.Departamento = CType(Row("Departamento"), String)
                End If
                If Not IsDBNull(Row("IsInGuardata")) Then
                    Item.IsInGuardata = CType(Row("IsInGuardata"), Boolean)
                End If
                If Not IsDBNull(Row("IsValid")) Then
                    Item.IsValid = CType(Row("IsValid"), Boolean)
                End If
                If Not IsDBNull(Row("IsCancelledInGuardata")) Then
                    Item.IsCancelledInGuardata = CType(Row("IsCancelledInGuardata"), Boolean)
                End If

                'Agregado el 31/Enero/2012
                If Not IsDBNull(Row("PDFFile")) Then
                    Item.PDFFile = CType(Row("PDFFile"), String)
                End If
                'Agregado el 30/Junio/2014
                If Not IsDBNull(Row("ClaveCliente")) Then
                    Item.ClaveCliente = CType(Row("ClaveCliente"), String)
                End If
                If Not IsDBNull(Row("AcuseCancelado")) Then
                    Item.AcuseCancelado = CType(Row("AcuseCancelado"), String)
                End If
                'Agregado el 16/Julio/2014
                If Not IsDBNull(Row("PSECFDI")) Then
                    Item.PSECFDI = Row("PSECFDI").ToString()
                End If

                If Not IsDBNull(Row("TotalEnLetras")) Then
                    Item.TotalEnLetras = Row("TotalEnLetras").ToString()
                End If
                If Not IsDBNull(Row("CertificadoSAT")) Then
                    Item.CertificadoSAT = Row("CertificadoSAT").ToString()
                End If
                If Not IsDBNull(Row("TimbreDigital")) Then
                    Item.TimbreDigital = Row("TimbreDigital").ToString()
                End If
                'Agregado el 24/Febrero/2020
                If Row.Table.Columns.Contains("FechaActualizacionSAT") AndAlso Not IsDBNull(Row("FechaActualizacionSAT")) Then
                    Item.FechaActualizacionSAT = CType(Row("FechaActualizacionSAT"), Date)
                End If
                If Row.Table.Columns.Contains("EstatusSAT") AndAlso Not IsDBNull(Row("EstatusSAT")) Then
                    Item.EstatusSAT = CType(Row("EstatusSAT"), String)
                End If
                If Row.Table.Columns.Contains("EstatusRelacion") AndAlso Not IsDBNull(Row("EstatusRelacion")) Then
                    Item.EstatusRelacion = CType(Row("EstatusRelacion"), Boolean)
                End If
                If Row.Table.Columns.Contains("Sucursal") AndAlso Not IsDBNull(Row("Sucursal")) Then
                    Item.Sucursal = CType(Row("Sucursal"), String)
                End If
                If Row.Table.Columns.Contains("LugarExpedicion") AndAlso Not IsDBNull(Row("LugarExpedicion")) Then
                    Item.LugarExpedicion = CType(Row("LugarExpedicion"), String)
                End If
                If Not IsDBNull(Row("EstadoPagado")) Then
                    Item.EstadoPagado = CType(Row("EstadoPagado"), Integer)
                End If
                If Not IsDBNull(Row("EstatusCancelacion")) Then
                    ' The stored number is cast directly to the eEstatusCancelacion enum declared
                    ' on the Facturak CLS_ComprobanteInfo. No check is made that the value is one
                    ' of the enum's named members.
                    Item.EstatusCancelacion = CType(Row("EstatusCancelacion"), Global.LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion)
                End If
                If Not IsDBNull(Row("PSECFDICAN")) Then
                    Item.PSECFDICAN = CType(Row("PSECFDICAN"), Integer)
                End If
                If Not IsDBNull(Row("FolioCancelacion")) Then
                    Item.FolioCancelacion = CType(Row("FolioCancelacion"), String)
                End If
                If Not IsDBNull(Row("IDCliente")) Then
                    Item.IDCliente = CType(Row("IDCliente"), Integer)
                End If
                If Not IsDBNull(Row("AgrupacionId")) Then
                    Item.AgrupacionId = CType(Row("AgrupacionId"), Integer)
                End If

                Return Item
            Catch ex As Exception
                ' Cast and missing-column errors go back to the caller. The search methods then
                ' fold the message into their own exception.
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Returns Nothing when GetComprobanteAsTable yields no table or an empty one. Otherwise
        ''' only the first row is mapped.
        ''' </summary>
        Public Function GetComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo

            Dim Item As CLS_ComprobanteInfo = Nothing

            Try
                Dim tbl As DataTable = GetComprobanteAsTable(ComprobanteInfo)
                Dim row As DataRow
                If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                    row = tbl.Rows(0)
                    Item = GetComprobante(row)
                    ' The caller's ComprobanteBookId replaces the cve_bloq read from the row. The
                    ' result therefore keeps the block id it was asked for, even when the row's
                    ' cve_bloq is null or different.
                    Item.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
                Return Item
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Searches every active eFact_Cfds block by FolioSeries and OperationId. It returns the
        ''' first row of the combined result, or Nothing when no block table exists or nothing
        ''' matches.
        ''' </summary>
        Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer) As CLS_ComprobanteInfo

            Dim strSQL As String
            Dim DatSet As DataTable
            Dim Item As CLS_ComprobanteInfo = Nothing

            Try
                ' An empty SerieName passes this check, but a Nothing SerieName or an OperationId
                ' of zero or less does not. In those cases the thrown exception is caught below
                ' and rethrown with the "CLS_ComprobanteDAO.GetComprobante: " prefix.
                If Not SerieName Is Nothing AndAlso OperationId > 0 Then
                    'Obtenemos los bloques especiales que almacenan comprobantes
                    strSQL = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
                    DatSet = SqlHelper.ExecuteDatatable(strSQL, ConnectionString, 90)
                    Dim sSQL As New StringBuilder
                    If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                        For Each row As DataRow In DatSet.Rows
                            ' A block with no matching dbmaestra row has a null tab_enc because of
                            ' the left join. That block is skipped, since its ToString is empty.
                            If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                                ' "union all" is written only between selects, so the first select
                                ' has no prefix. With tables A and B the text is "select … from A
                                ' …", then "union all", then "select … from B …".
                                If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                                    sSQL.AppendLine("union all ")
                                End If
                                ' GetComprobanteFieldList(False) gives every table the same column
                                ' list, which UNION ALL needs to line up the columns. IsNull makes
                                ' an empty SerieName also match rows whose FolioSeries is null.
                                ' Single quotes in SerieName are doubled so they stay inside the
                                ' literal.
                                sSQL.AppendLine(String.Format("select {0} from {1} where IsNull({2},'') = '{3}' and {4} = '{5}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString.Trim, _
                                                              "FolioSeries", SerieName.Replace("'", "''"), "OperationId", OperationId))
                            End If
                        Next
                    End If
                    ' When no block had a tab_enc, the builder is empty. No second query runs and
                    ' Item stays Nothing.
                    If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                        DatSet = SqlHelper.ExecuteDatatable(sSQL.ToString, ConnectionString, 90)

                        Dim row As DataRow
                        If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                            row = DatSet.Rows(0)
                            ' Only the first matching row is mapped, even if several block tables
                            ' hold a match.
                            Item = GetComprobante(row)
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                ' Only the message is carried into the new Exception; the caught exception is not
                ' attached to it.
                Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Item
        End Function

        ''' <summary>
        ''' BookId must parse as an Integer greater than zero, and Num_Doc must not be Nothing.
        ''' Otherwise the parameter exception is thrown and wrapped.
        ''' </summary>
        Public Function GetComprobanteByBookIdNum_Doc(ByVal Num_Doc As String, ByVal BookId As String) As CLS_ComprobanteInfo

            Dim strSQL As String
            Dim DatSet As DataTable
            Dim Item As CLS_ComprobanteInfo = Nothing

            Try
                Dim bookNumber As Integer
                If Not Num_Doc Is Nothing AndAlso Integer.TryParse(BookId, bookNumber) AndAlso bookNumber > 0 Then
                    'Solo buscamos en el bloque que se recibe
                    strSQL = String.Format("select * from dbENC{0} where {1} = '{2}' and {1} > 0", bookNumber, "num_doc", Num_Doc.Replace("'", "''"))
                    ' This query uses select * instead of GetComprobanteFieldList. The dbENC table
                    ' must therefore contain every column that GetComprobante(Row) reads without a
                    ' Columns.Contains check.
                    DatSet = SqlHelper.ExecuteDatatable(strSQL, ConnectionString, 90)

                    Dim row As DataRow
                    If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                        row = DatSet.Rows(0)
                        Item = GetComprobante(row)
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                ' The prefix names GetComprobante, not GetComprobanteByBookIdNum_Doc. Searching
                ' logs for this method needs that name.
                Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Item
        End Function

        ''' <summary>
        ''' Método que busca un solo comprobante de venta en un rango de bloques.
        ''' </summary>
        ''' <param name="SerieName"></param>
        ''' <param name="OperationId"></param>
        ''' <param name="MesesConsulta"></param>
        ''' <returns></returns>
        ''' <remarks>Último cambio 31/Enero/2012</remarks>
        Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer, ByVal MesesConsulta As Integer) As CLS_ComprobanteInfo

            ' This overload differs from GetComprobante(SerieName, OperationId) in two ways. It
            ' limits the search to the newest MesesConsulta blocks not later than the current
            ' month, and it compares FolioSeries without IsNull.
            Dim strSQL As String
            Dim DatSet As DataTable
            Dim Item As CLS_ComprobanteInfo = Nothing

            Try
                If Not SerieName Is Nothing AndAlso OperationId > 0 Then
                    'Obtenemos los bloques especiales que almacenan comprobantes
                    Dim maxBloque As String = String.Format("eFact_Cfds{0}{1}", Now.Year.ToString("0000"), Now.Month.ToString("00"))
                    ' top(MesesConsulta) keeps that many blocks with the highest cve_bloq among
                    ' those with des_bloq up to the current month. For example, 3 searches at most
                    ' three block tables. A value of 0 returns no blocks, so the method returns
                    ' Nothing.
                    strSQL = String.Format("select top({0}) b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq <= '{1}' and b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc", MesesConsulta, maxBloque)
                    DatSet = SqlHelper.ExecuteDatatable(strSQL, ConnectionString, 90)
                    Dim sSQL As New StringBuilder
                    If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                        For Each row As DataRow In DatSet.Rows
                            If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                                If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                                    sSQL.AppendLine("union all ")
                                End If
                                ' FolioSeries is compared without IsNull here. Rows whose
                                ' FolioSeries is null never match, even for an empty SerieName.
                                sSQL.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and {4} = '{5}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString.Trim, _
                                                              "FolioSeries", SerieName.Replace("'", "''"), "OperationId", OperationId))
                            End If
                        Next
                    End If
                    If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                        DatSet = SqlHelper.ExecuteDatatable(sSQL.ToString, ConnectionString, 90)

                        Dim row As DataRow
                        If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                            row = DatSet.Rows(0)
                            Item = GetComprobante(row)
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Item
        End Function

        ''' <summary>
        ''' Only SerieName is checked for Nothing. A Nothing FolioNumber is treated as an empty
        ''' string when the query is built.
        ''' </summary>
        Public Function GetComprobanteBySerieFolio(ByVal SerieName As String, ByVal FolioNumber As String) As CLS_ComprobanteInfo

            Dim strSQL As String
            Dim DatSet As DataTable
            Dim Item As CLS_ComprobanteInfo = Nothing

            Try
                If Not SerieName Is Nothing Then
                    'Obtenemos los bloques especiales que almacenan comprobantes
                    strSQL = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
                    DatSet = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                    Dim sSQL As New StringBuilder
                    If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                        For Each row As DataRow In DatSet.Rows
                            If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                                If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                                    sSQL.AppendLine("union all ")
                                End If
                                ' The stored FolioNumber is turned into text, and a null becomes
                                ' "0". Passing "0" therefore also matches rows with a null folio,
                                ' while an empty FolioNumber matches neither.
                                sSQL.AppendLine(String.Format("select {0} from {1} where isnull({2}, '') = '{3}' and convert(nvarchar(50),isnull({4},0)) = '{5}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString.Trim, "FolioSeries", SerieName.Replace("'", "''"), "FolioNumber", If(FolioNumber, String.Empty).Replace("'", "''")))
                            End If
                        Next
                    End If
                    If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                        DatSet = SqlHelper.ExecuteDatatable(sSQL.ToString, ConnectionString)

                        Dim row As DataRow
                        If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                            row = DatSet.Rows(0)
                            Item = GetComprobante(row)
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobanteBySerieFolio: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Item
        End Function

        ''' <summary>
        ''' The UUID must not be Nothing, though an empty string is accepted. Matching follows the
        ''' database's own string comparison of the raw UUID column.
        ''' </summary>
        Public Function GetComprobanteByUUID(ByVal UUID As String) As CLS_ComprobanteInfo

            Dim strSQL As String
            Dim DatSet As DataTable
            Dim Item As CLS_ComprobanteInfo = Nothing

            Try
                If Not UUID Is Nothing Then

                    'Obtenemos los bloques especiales que almacenan comprobantes
                    strSQL = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
                    DatSet = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                    Dim sSQL As New StringBuilder
                    If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                        For Each row As DataRow In DatSet.Rows
                            If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                                If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                                    sSQL.AppendLine("union all ")
                                End If
                                ' Quotes in the UUID are doubled. No trimming is applied to the
                                ' argument.
                                sSQL.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString.Trim, "UUID", UUID.Replace("'", "''")))
                            End If
                        Next
                    End If
                    If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                        DatSet = SqlHelper.ExecuteDatatable(sSQL.ToString, ConnectionString)

                        Dim row As DataRow
                        If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                            row = DatSet.Rows(0)
                            ' The first row found in any block table is returned, and later
                            ' duplicates are ignored.
                            Item = GetComprobante(row)
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobanteByUUID: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Item
        End Function

        ''' <summary>
        ''' Regresa un Comprobante buscando por NoControl.
        ''' </summary>
        ''' <param name="SerieName"></param>
        ''' <param name="NoControl"></param>
        ''' <returns></returns>
        ''' <remarks>Último cambio: 8/Enero/2008</remarks>
        Public Function GetComprobanteByNoControl(ByVal SerieName As String, ByVal NoControl As String) As CLS_ComprobanteInfo

            Dim strSQL As String
            Dim DatSet As DataTable
            Dim Item As CLS_ComprobanteInfo = Nothing

            Try
                ' NoControl and SerieName are checked for Nothing before the search starts.
                If Not NoControl Is Nothing AndAlso Not SerieName Is Nothing Then
                    'Obtenemos los bloques especiales que almacenan comprobantes
                    strSQL = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Cfds%' and b.estatus = 'A' order by b.cve_bloq desc"
                    DatSet = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                    Dim sSQL As New StringBuilder
                    If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                        For Each row As DataRow In DatSet.Rows
                            If Not String.IsNullOrEmpty(row("tab_enc").ToString()) Then
                                If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                                    sSQL.AppendLine("union all ")
                                End If
                                ' Only non-cancelled comprobantes (iscancelled = 0) are found, so
                                ' a cancelled one with the same NoControl returns Nothing.
                                ' SerieName is trimmed before comparing, but NoControl is compared
                                ' as given.
                                sSQL.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and {4} = '{5}' and num_doc > 0 and iscancelled = 0", GetComprobanteFieldList(False), row("tab_enc").ToString.Trim, _
                                                              "NoControl", NoControl.Replace("'", "''"), "FolioSeries", SerieName.Trim.Replace("'", "''")))
                            End If
                        Next
                    End If
                    ' When no block table exists, no query runs and Nothing is returned without
                    ' error.
                    If Not String.IsNullOrEmpty(sSQL.ToString.Trim) Then
                        DatSet = SqlHelper.ExecuteDatatable(sSQL.ToString, ConnectionString)

                        Dim row As DataRow
                        If Not DatSet Is Nothing AndAlso DatSet.Rows.Count > 0 Then
                            row = DatSet.Rows(0)
                            Item = GetComprobante(row)
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                ' Parameter errors and query errors both arrive here and leave as a new Exception
                ' prefixed with this method's name.
                Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobanteByNoControl: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Item
        End Function

    End Class


End Namespace
