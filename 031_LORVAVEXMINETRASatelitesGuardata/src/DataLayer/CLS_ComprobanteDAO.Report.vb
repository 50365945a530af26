' Builds and runs T-SQL for reports and small edits on invoice header tables, where each "book"
' has its own table whose name comes from CLS_MAESTRA.GetHeaderTableName, given either a book name
' or a book id. Single-book methods resolve one table, format a statement into it, and run it
' through SqlHelper with the class ConnectionString. Multi-book methods first read active books
' from dbCONF_BLOQ whose des_bloq starts with m_BookNamePrefix, then join one select per book with
' UNION. Every per-book select uses the same column list, which is what lets the UNION work.
' GetComprobantesTableEx hands a positional parameter array to GetSpecialQueryForDigitalizer, so
' that array's order is part of their contract.
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Report"
    ''' <summary>
    ''' Returns a batch template, not a runnable query: the {0} slot must be filled with a select
    ''' whose columns match, in order, the 18 columns named in the insert below. The batch then
    ''' fills NoControl per row from each row's operation book and returns every collected row.
    ''' </summary>
    Private Function StrongQueryBuilder() As String
        Try
            Dim sql As New StringBuilder
            ' @BookId holds the current cursor value, and @sql holds the dynamic update text,
            ' which is built fresh for each book.
            sql.AppendLine("declare @BookId numeric(18,0)")
            sql.AppendLine("declare @sql nvarchar(1000)")
            sql.AppendLine()
            ' #DATOS is a local temporary table private to the session running this batch; the
            ' dynamic update below still sees it. The batch drops it after the final select.
            sql.AppendLine("create table #DATOS")
            sql.AppendLine("(")
            sql.AppendLine("NUM_DOC numeric(18,0),")
            sql.AppendLine("USUARIO nvarchar(50),")
            sql.AppendLine("ULTIMOUSR nvarchar(50),")
            sql.AppendLine("Email nvarchar(500),")
            sql.AppendLine("FolioSeries nvarchar(50),")
            sql.AppendLine("FolioNumber numeric(18,0),")
            sql.AppendLine("InvoiceDate datetime,")
            sql.AppendLine("ReceptorRFC nvarchar(50),")
            sql.AppendLine("ReceptorName nvarchar(500),")
            sql.AppendLine("SubTotal money,")
            sql.AppendLine("Descuento money,")
            sql.AppendLine("IVA money,")
            sql.AppendLine("Total money,")
            sql.AppendLine("isSent bit,")
            sql.AppendLine("isCancelled bit,")
            sql.AppendLine("BookId numeric(18,0),")
            sql.AppendLine("OperationBookId numeric(18,0),")
            sql.AppendLine("OperationId numeric(18,0),")
            sql.AppendLine("NoControl nvarchar(50)")
            sql.AppendLine(")")
            sql.AppendLine()
            ' NoControl is left out of the insert list, so it starts as null for every row and is
            ' set only by the per-book update below.
            sql.AppendLine("insert #DATOS(NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber,InvoiceDate,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent,isCancelled,BookId,OperationBookId,OperationId)")
            ' Left as a format slot; any other brace added to this template would break the
            ' caller's String.Format.
            sql.AppendLine("{0}")
            sql.AppendLine()
            sql.AppendLine("declare #CURSOR cursor local")
            sql.AppendLine("for")
            ' Distinct gives one update per operation book rather than one per row; a null
            ' OperationBookId also appears once but fails the > 0 test.
            sql.AppendLine("select distinct(OperationBookId)")
            sql.AppendLine("from #DATOS")
            sql.AppendLine("open #CURSOR")
            sql.AppendLine()
            sql.AppendLine("fetch #CURSOR into @BookId")
            sql.AppendLine()
            sql.AppendLine("while (@@fetch_status=0)")
            sql.AppendLine("begin")
            ' Rows whose OperationBookId is zero, negative or null are never updated, so their
            ' NoControl stays null.
            sql.AppendLine("if(@BookId > 0)")
            sql.AppendLine("begin")
            ' The table name is assembled from the book id because each book has its own dbENC
            ' table, which a static statement cannot name. Example: @BookId 12 gives a join
            ' against dbENC12.
            sql.AppendLine("set @sql = 'update TMP ")
            sql.AppendLine("set TMP.NoControl = BK.NoControl ")
            ' Because the join is a left join, a row with no matching num_doc in the book table
            ' still matches the where clause and gets NoControl set to null.
            sql.AppendLine("from #DATOS TMP left join dbENC' + convert(nvarchar(10),@BookId) + ' BK on TMP.OperationId=BK.num_doc ")
            sql.AppendLine("where (TMP.OperationBookId='+convert(nvarchar(10),@BookId)+');'")
            sql.AppendLine()
            ' The dynamic batch runs in the same session, so it can see and change #DATOS.
            sql.AppendLine("exec sp_executesql @sql")
            sql.AppendLine("end")
            sql.AppendLine()
            sql.AppendLine("fetch #CURSOR into @BookId")
            sql.AppendLine("end")
            sql.AppendLine("close #CURSOR")
            sql.AppendLine("deallocate #CURSOR")
            sql.AppendLine()
            sql.AppendLine("select *")
            sql.AppendLine("from #DATOS")
            sql.AppendLine()
            sql.AppendLine("drop table #DATOS")
            Return sql.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Returns every header row of one book whose InvoiceDate lies between fini and ffin and whose
    ''' comprobante type is not 'P'. It also extracts the type and the payment method by slicing the
    ''' stored XML. On any error it returns Nothing rather than throwing.
    ''' </summary>
    Public Function GetComprobantesTable2(Book_Name As String, fini As String, ffin As String, usr As String) As DataTable
        Try
            Dim objClsBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' The table name is pasted into the SQL as it stands; only the three value arguments
            ' are escaped by doubling single quotes.
            Dim tcta As String = objClsBook.GetHeaderTableName(Book_Name)

            ' Worked trace of TypeDescription: PATINDEX finds p, the start of the 19-character
            ' text TipoDeComprobante=", and RIGHT keeps LEN-p-18 characters, which begin just
            ' after that opening quote. SUBSTRING(s,0,n) returns n-1 characters, so the value
            ' stops before the next quote. For ...TipoDeComprobante="I" ..., s begins I", n is 2,
            ' and the result is "I".
            Dim Sql As String = String.Format("SELECT NUM_DOC,FHA_ALTA," +
            "SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=" & Chr(34) & "%', A.CFDXML) - 18),0,PATINDEX('%" & Chr(34) & "%',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=" & Chr(34) & "%', A.CFDXML) - 18))) AS TypeDescription," +
            "FolioSeries," +
            "FolioNumber," +
            "InvoiceDate," +
            "UUID," +
            "EmisorRFC," +
            "EmisorName," +
            "SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX(" &
            "(CASE WHEN VERSION=3.3 THEN '%FORMAPAGO=%' ELSE '%METODODEPAGO=" & Chr(34) & "%' END)," &
            "A.CFDXML) - " &
            "(CASE WHEN VERSION=3.3 THEN 10 ELSE 13 END)),0," &
            " PATINDEX('%" & Chr(34) & " %',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX(" &
            "(CASE WHEN VERSION=3.3 THEN '%FORMAPAGO=%' ELSE '%METODODEPAGO=" & Chr(34) & "%' END)," &
            "A.CFDXML) - " &
            "(CASE WHEN VERSION=3.3 THEN 10 ELSE 13 END)))) AS MetodoPago ," &
            "SubTotal," +
            "Descuento," +
            "IVA," +
            "IvaRetenido," +
            "IsrRetenido," +
            "Total," +
            "Moneda," +
            "DocSap," +
            "MonSap," +
            "ImporteSap," +
            "CASE WHEN (ISNULL(ValInterna, '0') = '0') THEN CONVERT(BIT, 1) ELSE CONVERT(BIT, 0) END AS ValInterna," +
            "EstatusSat," +
            "FechaActualizacionSat," +
            "FhaInicialXML," +
            "EstatusIniSat," +
            "ListaNegra," +
            "USUARIO,Version,CVE_BLOQ as BookId, Email, EmisorClave, Referencia, IsInGuardata ,(cast(0 as bit)) as Complementos" +
            " FROM {0} A where num_doc>0 and InvoiceDate>=CONVERT(DATETIME,'{1}',103) and InvoiceDate<=CONVERT(DATETIME,'{2}',103) and USUARIO = (CASE WHEN '{3}' = 'Todos' THEN USUARIO ELSE '{3}' END) and SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=" & Chr(34) & "%', A.CFDXML) - 18),0,PATINDEX('%" & Chr(34) & "%',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX('%TipoDeComprobante=" & Chr(34) & "%', A.CFDXML) - 18))) <> 'P' ORDER BY InvoiceDate ", tcta, Replace(fini, "'", "''"), Replace(ffin, "'", "''"), Replace(usr, "'", "''"))

            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString, 9999)
        Catch ex As Exception
            ' Callers get Nothing on failure, not an exception, so they must check for it before
            ' using the table.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Toggles ValInterna for one document of the book. True only means no exception was raised; it
    ''' is still True when no row has that num_doc.
    ''' </summary>
    Public Function UpdateValInterna(Book_Name As String, Id As Integer) As Boolean
        Try
            Dim objClsBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tcta As String = objClsBook.GetHeaderTableName(Book_Name)

            ' Traced values: 1 becomes 0, and any other value becomes 1. A null also becomes 0,
            ' because NULL <> 1 is not true and the CASE falls to ELSE.
            Dim sql As String = String.Format("UPDATE {0} SET ValInterna = (CASE WHEN ValInterna <> 1 THEN 1 ELSE 0 END) where num_doc={1}", tcta, Id)
            SqlHelper.ExecuteNonQuery(sql, ConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the three SAP fields, as quoted strings, on every row of the book whose UUID matches.
    ''' It returns False on any exception, and True even when no row matched.
    ''' </summary>
    Public Function UpdateSAP(Book_Name As String, UUID As String, DocSAP As String, MonSAP As String, ImporteSAP As String) As Boolean
        Try
            Dim objClsBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tcta As String = objClsBook.GetHeaderTableName(Book_Name)

            ' Placeholder {1} is the UUID in the where clause, while {2} to {4} fill the set list,
            ' matching the argument order after tcta.
            Dim sql As String = String.Format("UPDATE {0} SET DocSAP = '{2}', MonSAP = '{3}', ImporteSAP = '{4}' where UUID='{1}'", tcta, Replace(UUID, "'", "''"), Replace(DocSAP, "'", "''"), Replace(MonSAP, "'", "''"), Replace(ImporteSAP, "'", "''"))
            SqlHelper.ExecuteNonQuery(sql, ConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites Observaciones on the row with this num_doc. Single quotes in the comment are
    ''' doubled so that the literal stays intact.
    ''' </summary>
    Public Function UpdateComentario(Book_Name As String, Id As Integer, Comment As String) As Boolean
        Try
            Dim objClsBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tcta As String = objClsBook.GetHeaderTableName(Book_Name)

            Dim sql As String = String.Format("UPDATE {0} SET Observaciones = '{1}' where num_doc={2}", tcta, Replace(Comment, "'", "''"), Id)
            SqlHelper.ExecuteNonQuery(sql, ConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same shape as UpdateComentario, but the text goes into Referencia.
    ''' </summary>
    Public Function UpdateReferencia(Book_Name As String, Id As Integer, Comment As String) As Boolean
        Try
            Dim objClsBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tcta As String = objClsBook.GetHeaderTableName(Book_Name)

            Dim sql As String = String.Format("UPDATE {0} SET Referencia = '{1}' where num_doc={2}", tcta, Replace(Comment, "'", "''"), Id)
            SqlHelper.ExecuteNonQuery(sql, ConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns one book's invoices for a year and month. When a header table exists for the
    ''' "Digital_Documentos" book, it uses the variant that adds HasAttachment.
    ''' </summary>
    Public Function GetComprobantesTableEx(Book_Name As String, Anio As Integer, Mes As Integer) As DataTable
        Dim oBM As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Try
            Dim tcta As String = oBM.GetHeaderTableName(Book_Name)
            Dim tdoc As String = oBM.GetHeaderTableName("Digital_Documentos")
            Dim Sql As String
            ' In VB string comparison Nothing equals String.Empty, so a null name from
            ' GetHeaderTableName also selects the plain query.
            If tdoc = String.Empty Then
                Sql = String.Format("select CVE_BLOQ, NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,EmisorClave, EmisorRFC, EmisorName, ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,isSent,isCancelled, NoControl,CVE_BLOQ as BookId, Moneda, Paridad from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2})", tcta, Anio.ToString(), Mes.ToString())
            Else
                ' The order matters: GetSpecialQueryForDigitalizer reads {0} as the invoice table,
                ' {1} as the documents table, and {2} and {3} as year and month.
                Dim params As String() = {tcta, tdoc, Anio.ToString(), Mes.ToString()}
                Sql = Me.GetSpecialQueryForDigitalizer(params)
            End If

            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The book name is the prefix plus a four-digit year and a two-digit month. Example: Anio 2024
    ''' and Mes 3 give prefix &amp; "2024" &amp; "03". The method returns all live rows (num_doc
    ''' &gt; 0) of that book.
    ''' </summary>
    Public Function GetComprobantesEmitidosByMesTable(Anio As Integer, Mes As Integer) As DataTable
        Try
            Dim sql As String
            Dim objClsBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tcta As String = objClsBook.GetHeaderTableName(m_BookNamePrefix & Format(Anio, "####") & Format(Mes, "0#"))

            sql = String.Format("select *,CVE_BLOQ as BookId from {0} where (num_doc>0);", tcta)

            Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Collects, across all active books, the documents cancelled locally that have a UUID and are
    ''' not yet marked cancelled at SAT (IsCancelledSAT is null or not 1).
    ''' </summary>
    Public Function GetCFDIsCanceladosPdtesSATTable() As DataTable
        Dim Sql As String
        Dim tcta As String

        Try
            Dim BookIdCur As Integer
            Dim objClsBook As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

            Sql = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)

            Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable(Sql, ConnectionString)

            Sql = ""
            ' UNION goes between selects, never after the last one. With 3 books it is added after
            ' books 1 and 2. UNION also removes rows that are identical across books.
            Dim keyword As String = "UNION"
            Dim maxBooks As Integer = dtBooks.Rows.Count
            Dim currentBook As Integer = 1

            For Each dr As DataRow In dtBooks.Rows
                BookIdCur = CType(dr("cve_bloq"), Integer)
                ' A new CLS_MAESTRA is created for each book here, while the later methods reuse a
                ' single instance.
                objClsBook = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                tcta = objClsBook.GetHeaderTableName(BookIdCur)
                Sql &= String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID, FechaTimbrado,FolioApprovalYear,FolioApprovalNumber,InvoiceDate,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,isSent,isCancelled,CancelledOn, IsCancelledSAT, CancelledOnSAT, NoControl, CVE_BLOQ as BookId, OperationType, Moneda, Paridad, Departamento FROM {0} WHERE (num_doc>0) AND (isCancelled=1) AND (UUID <> '') AND (isCancelledSAT Is Null or isCancelledSAT <> 1)", tcta)
                Sql &= IIf(maxBooks > currentBook, String.Format("{0} {1} {0}", vbCrLf, keyword), "")
                currentBook += 1
            Next

            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString, 999)
        Catch ex As Exception
            ' The error is written to the console and rethrown as a new Exception that keeps only
            ' the message text.
            Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobantesCanceladosTable: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns every live row of every active book as one table, newest InvoiceDate first.
    ''' </summary>
    Public Function GetAllComprobantesTable() As DataTable
        Dim Sql As String
        Dim tcta As String

        Try
            Dim BookIdCur As Integer
            Dim objClsBook As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

            Sql = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)

            Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable(Sql, ConnectionString)

            Sql = ""
            Dim keyword As String = "UNION"
            Dim maxBooks As Integer = dtBooks.Rows.Count
            Dim currentBook As Integer = 1

            objClsBook = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            For Each dr As DataRow In dtBooks.Rows
                BookIdCur = CType(dr("cve_bloq"), Integer)
                tcta = objClsBook.GetHeaderTableName(BookIdCur)
                Sql &= String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,IvaRetenido,IsrRetenido,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (num_doc>0)", tcta)
                Sql &= IIf(maxBooks > currentBook, String.Format("{0} {1} {0}", vbCrLf, keyword), "")
                currentBook += 1
            Next

            ' Placed after the whole UNION, this ORDER BY sorts the combined result and not just
            ' the last book's select.
            Sql &= vbCrLf & Space(1) & "ORDER BY InvoiceDate DESC"
            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns folio series, number and date of all invoices later than InitialDate, searching the
    ''' book for InitialDate's month and every active book with an equal or greater id.
    ''' </summary>
    Public Function GetComprobantesbyFecha(InitialDate As DateTime) As DataTable
        Dim Sql As String
        Dim tcta As String


        Try
            Dim BookIdCur As Integer

            Dim objClsBook As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

            ' The des_bloq looked up here is built from the prefix, the year, and the month
            ' formatted with "##".
            Sql = String.Format("select cve_bloq from dbCONF_BLOQ where (des_bloq = '{0}{1}{2}')", m_BookNamePrefix, InitialDate.Year, InitialDate.Month.ToString("##"))
            Dim lastBookId As Integer = ExecuteScalar(Sql, Nothing, Nothing)


            ' Later books are chosen by comparing cve_bloq with the id found above, so book ids
            ' are treated as increasing with time.
            Sql = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A' and CVE_BLOQ >= {1}", m_BookNamePrefix, lastBookId)

            Dim dtBooks As DataTable = SqlHelper.ExecuteDatatable(Sql, ConnectionString)

            Sql = ""
            Dim keyword As String = "UNION"
            Dim maxBooks As Integer = dtBooks.Rows.Count
            Dim currentBook As Integer = 1

            objClsBook = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            For Each dr As DataRow In dtBooks.Rows
                BookIdCur = CType(dr("cve_bloq"), Integer)
                tcta = objClsBook.GetHeaderTableName(BookIdCur)
                ' The literal is written as yyyyMMdd, which does not depend on the server language,
                ' and the comparison is strictly greater, so an invoice exactly at InitialDate is
                ' left out.
                Sql &= String.Format("select FolioSeries,FolioNumber,InvoiceDate from {0} where (num_doc>0)and({1}>'{2}')", tcta, "InvoiceDate", Format(InitialDate, "yyyyMMdd HH:mm:ss"))
                Sql &= IIf(maxBooks > currentBook, String.Format("{0} {1} {0}", vbCrLf, keyword), "")
                currentBook += 1
            Next

            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the report columns for the book named prefix &amp; year &amp; month, limited to
    ''' invoices dated in that year and month.
    ''' </summary>
    Public Function GetComprobantesToReportTable(Anio As Integer, Mes As Integer) As DataTable
        Dim sql As String
        Dim sqlBooks As String
        Dim tcta As String
        Dim aux As String

        Try
            'Obtenemos el periodo y el año para obtener el libro ganador
            Dim anioaux As String = Format(Anio, "0#")
            Dim mesaux As String = Format(Mes, "0#")
            Dim BookIdCur As Integer

            aux = m_BookNamePrefix & anioaux & mesaux
            aux = String.Format("where (des_bloq='{0}')", aux)
            ' Unlike the other multi-book queries, this lookup matches des_bloq exactly and does
            ' not filter on estatus, so an inactive book with that name is also read.
            sqlBooks = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", aux)

            ' Runs through the base class ExecuteDatatable instead of SqlHelper, like the final
            ' query below.
            Dim dtBooks As DataTable = ExecuteDatatable(sqlBooks, Nothing, Nothing)

            sql = ""
            Dim keyword As String = "UNION"
            Dim maxBooks As Integer = dtBooks.Rows.Count
            Dim currentBook As Integer = 1
            Dim objClsBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

            For Each dr As DataRow In dtBooks.Rows
                BookIdCur = CType(dr("cve_bloq"), Integer)
                tcta = objClsBook.GetHeaderTableName(BookIdCur)
                sql &= String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID, FechaTimbrado,FolioApprovalYear,FolioApprovalNumber,InvoiceDate,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent,isCancelled, CancelledOn, NoControl, OperationType,Pedimento,FhaPedimento,Aduana,CVE_BLOQ as BookId, Moneda, Paridad, Departamento from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2})", tcta, Anio.ToString(), Mes.ToString())
                sql &= IIf(maxBooks > currentBook, String.Format("{0} {1} {0}", vbCrLf, keyword), "")
                currentBook += 1
            Next

            Return ExecuteDatatable(sql, Nothing, Nothing)
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ComprobanteDAO.GetComprobantesToReportTable: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Lists each active book with its header and detail table names. The left outer join keeps
    ''' books that have no dbMaestra row, and for them tab_enc and tab_det come back null.
    ''' </summary>
    Public Function GetComprobantesTables() As DataTable
        Dim Sql As New System.Text.StringBuilder
        Try
            Sql.AppendFormat("select maestra.tab_enc, maestra.tab_det,configuracion.cve_bloq,configuracion.des_bloq from dbCONF_BLOQ configuracion {0}", vbCrLf)
            Sql.AppendFormat("left outer join dbMaestra maestra {0}", vbCrLf)
            Sql.AppendFormat("on configuracion.cve_bloq = maestra.Cve_Bloq {0}", vbCrLf)
            Sql.AppendFormat("where (des_bloq like '{0}%') and estatus = 'A';", m_BookNamePrefix)
            Return ExecuteDatatable(Sql.ToString, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#Region "Extra Methods"


    ''' <summary>
    ''' Looks up one value in a book's table: it returns column Descripcion from the first live row
    ''' whose column Clave equals FiltroValor, or "" when nothing matches.
    ''' </summary>
    Public Function ReplaceByDescripcion(BookName As String, Clave As String, Descripcion As String, FiltroValor As String) As String
        Dim oBE As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TablaOperacion As String = oBE.GetHeaderTableName(BookName)
        ' Column names are bracket-quoted by QuoteColumnName, and the filter value is escaped by
        ' doubling quotes. With no ORDER BY, which matching row comes first is not fixed.
        Dim sql As String = String.Format("select {2} from {0} where num_doc>0 and {1} = '{3}';", TablaOperacion, QuoteColumnName(Clave), QuoteColumnName(Descripcion), Replace(FiltroValor, "'", "''"))
        Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, ConnectionString)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            ' The DataTable column is read by the plain name, because the bracketed form exists
            ' only in the SQL text.
            Return dt.Rows(0).Item(Descripcion).ToString
        End If
        Return ""
    End Function


    Private Shared Function QuoteColumnName(ByVal name As String) As String
        If name Is Nothing Then name = String.Empty
        ' Closing brackets are doubled so that a name cannot end the identifier early. Example:
        ' a]b becomes [a]]b], and Nothing becomes [].
        Return "[" & name.Replace("]", "]]") & "]"
    End Function


    ''' <summary>
    ''' Produces a three-step batch: #con1 counts attachment rows per owner key and numeric control
    ''' number, #con2 holds the month's invoices with a numeric folio key, and the final select
    ''' left-joins them to flag attachments. The String() array is passed whole as the Format
    ''' argument array, so its positions map to {0}..{3}.
    ''' </summary>
    Private Function GetSpecialQueryForDigitalizer(ByVal params As String()) As String
        Dim sql As New StringBuilder

        Try
            ' The count is grouped on the same expression that is selected, so each
            ' (ClavePropietario, numeric NoControl) pair appears once with its number of
            ' documents.
            sql.AppendLine("select b.ClavePropietario, convert(numeric(18,0),dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))) AS NoControl, count(*) as ArchivosAdjuntos")
            sql.AppendLine("into #con1")
            sql.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      from {1} b")
            sql.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      where(b.num_doc > 0)")
            sql.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      group by b.ClavePropietario, dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))")
            sql.AppendLine("select a.CVE_BLOQ")
            sql.AppendLine(", a.NUM_DOC")
            sql.AppendLine(", a.FHA_ALTA")
            sql.AppendLine(", a.USUARIO")
            sql.AppendLine(", a.ULTIMOUSR")
            sql.AppendLine(", a.Email")
            sql.AppendLine(", a.FolioSeries")
            sql.AppendLine(", a.FolioNumber")
            ' The join key is taken from FolioNumber when it is neither null nor '0', and from the
            ' UUID otherwise, in both cases passed through dbo.fGetNumericValueString.
            sql.AppendLine(", (case when isnull(a.FolioNumber,'0')<>'0' then dbo.fGetNumericValueString(a.FolioNumber) else dbo.fGetNumericValueString(a.UUID) end) as FolioNumberAux")
            sql.AppendLine(", a.UUID")
            sql.AppendLine(", a.InvoiceDate")
            sql.AppendLine(", a.FechaTimbrado")
            sql.AppendLine(", a.EmisorClave")
            sql.AppendLine(", a.EmisorRFC")
            sql.AppendLine(", a.EmisorName")
            sql.AppendLine(", a.ReceptorRFC")
            sql.AppendLine(", a.ReceptorName")
            sql.AppendLine(", a.SubTotal")
            sql.AppendLine(", a.Descuento")
            sql.AppendLine(", a.IVA")
            sql.AppendLine(", a.Total")
            sql.AppendLine(", a.isSent")
            sql.AppendLine(", a.isCancelled")
            sql.AppendLine(", a.NoControl")
            sql.AppendLine(", a.CVE_BLOQ as BookId")
            sql.AppendLine(", a.Moneda")
            sql.AppendLine(", a.Paridad ")
            sql.AppendLine(", a.Departamento ")
            sql.AppendLine(" into #con2")
            sql.AppendLine("from {0} a ")
            ' Year and month are compared as numbers. Example: {2}=2024 and {3}=3 keep invoices
            ' dated in March 2024.
            sql.AppendLine("where (a.num_doc>0)and(year(a.InvoiceDate)={2} and month(a.InvoiceDate)={3})")
            sql.AppendLine("select a.CVE_BLOQ")
            sql.AppendLine(", a.NUM_DOC")
            sql.AppendLine(", a.FHA_ALTA")
            sql.AppendLine(", a.USUARIO")
            sql.AppendLine(", a.ULTIMOUSR")
            sql.AppendLine(", a.Email")
            sql.AppendLine(", a.FolioSeries")
            sql.AppendLine(", a.FolioNumber")
            sql.AppendLine(", a.UUID")
            sql.AppendLine(", a.InvoiceDate")
            sql.AppendLine(", a.FechaTimbrado")
            sql.AppendLine(", a.EmisorClave")
            sql.AppendLine(", a.EmisorRFC")
            sql.AppendLine(", a.EmisorName")
            sql.AppendLine(", a.ReceptorRFC")
            sql.AppendLine(", a.ReceptorName")
            sql.AppendLine(", a.SubTotal")
            sql.AppendLine(", a.Descuento")
            sql.AppendLine(", a.IVA")
            sql.AppendLine(", a.Total")
            sql.AppendLine(", a.isSent")
            sql.AppendLine(", a.isCancelled")
            sql.AppendLine(", a.NoControl")
            sql.AppendLine(", a.CVE_BLOQ as BookId")
            sql.AppendLine(", a.Moneda")
            sql.AppendLine(", a.Paridad ")
            sql.AppendLine(", a.Departamento ")
            sql.AppendLine(", bb.NoControl")
            ' Every group in #con1 has a count of at least 1, so a match always yields 1. An
            ' invoice with no match gets a null count and yields 0.
            sql.AppendLine(", (case when bb.ArchivosAdjuntos=0 or bb.ArchivosAdjuntos is null then CAST(0 AS BIT) else CAST(1 AS BIT) end) AS HasAttachment ")
            ' Invoices are matched to documents by issuer RFC equal to ClavePropietario and by the
            ' numeric folio key equal to the grouped control number. The result carries two
            ' NoControl columns, one from each side.
            sql.AppendLine("from #con2 a left join #con1 bb on (a.EmisorRFC=bb.ClavePropietario and convert(numeric(18,0),a.FolioNumberAux)=bb.NoControl) ")
            sql.AppendLine("drop table #con1 ")
            sql.AppendLine("drop table #con2 ")

            ' Format fills the placeholders throughout the batch, so the template must contain no
            ' other braces.
            Return String.Format(sql.ToString, params)
        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region

End Class
End Namespace
