' Reads and writes payment-receipt complements kept in six books: a header, its payments, the
' documents each payment settles, a tax summary per payment, and the retentions and transfers
' under each summary. Most methods resolve a book's physical table at call time through
' CLS_MAESTRA.GetHeaderTableName and return an empty, Nothing or default result when that name
' comes back empty. Readers cascade down the hierarchy through OperacionId, so mapping one header
' runs one query per child level for every row beneath it. Rows are suppressed by multiplying
' NUM_DOC by -1 rather than deleted, and most readers filter on num_doc > 0 so negated rows drop
' out. Inserts and updates hand field-value lists to Functions.InsertinBook and UpdateinBook,
' while the report methods send multi-statement T-SQL with temp tables, cursors and dynamic SQL
' over per-book tables named DBENC followed by a book id.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.NorlaVik
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.NorlaVik.DataLayer
Imports System.Text
Imports System.Windows.Forms

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos
    ''' <summary>
    ''' Instances keep no state of their own beyond what the base class provides; table names are
    ''' resolved anew on each call, so a change in the book configuration is seen by the next call.
    ''' </summary>
    Public Class CLS_RecepcionPagosDAO
        Inherits Facturak.CLS_BaseDataObject

#Region "Definicion de libro"

        ''' <summary>
        ''' Header book; its NUM_DOC is the OperacionId that the payment rows of RecepcionPagosPago
        ''' carry, which is how GetEntityObject finds its payments.
        ''' </summary>
        Private Const m_BookName As String = "RecepcionPagos"

        Shared ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Resolved on every read, not cached, and an empty string when CONFIG or ConnectionString
        ''' is missing, as GetHeaderTableName decides.
        ''' </summary>
        Private ReadOnly Property m_HeaderTableName As String
            Get
                Return GetHeaderTableName(BookName)
            End Get
        End Property

#End Region

#Region "Definicion de libro2"

        ''' <summary>
        ''' Payment book: each row is one payment, linked upward by OperacionId to a header NUM_DOC
        ''' and sideways by ComprobanteBookId and ComprobanteId to a header row in the DBENC table
        ''' of that book.
        ''' </summary>
        Private Const m_BookName2 As String = "RecepcionPagosPago"

        Shared ReadOnly Property BookName2 As String
            Get
                Return m_BookName2
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName2 As String
            Get
                Return GetHeaderTableName(BookName2)
            End Get
        End Property

#End Region

#Region "Definicion de libro3"

        ''' <summary>
        ''' Related-document book: rows carry OperacionId equal to a payment NUM_DOC and
        ''' IdDocumento, the UUID of the settled document that the UUID lookups and GetSaldoByUUID
        ''' filter on.
        ''' </summary>
        Private Const m_BookName3 As String = "RecepcionPagosDoctoRelacionado"

        Shared ReadOnly Property BookName3 As String
            Get
                Return m_BookName3
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName3 As String
            Get
                Return GetHeaderTableName(BookName3)
            End Get
        End Property

#End Region

#Region "Definicion de libro4"

        ''' <summary>
        ''' Tax-summary book under a payment (OperacionId is the payment NUM_DOC); its own NUM_DOC
        ''' is in turn the OperacionId of the retention and transfer rows.
        ''' </summary>
        Private Const m_BookName4 As String = "RecepcionPagosImpuestos"

        Shared ReadOnly Property BookName4 As String
            Get
                Return m_BookName4
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName4 As String
            Get
                Return GetHeaderTableName(BookName4)
            End Get
        End Property

#End Region

#Region "Definicion de libro5"

        ''' <summary>
        ''' Retention rows, each keyed to one tax-summary row through OperacionId.
        ''' </summary>
        Private Const m_BookName5 As String = "RecepcionPagosRetencion"

        Shared ReadOnly Property BookName5 As String
            Get
                Return m_BookName5
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName5 As String
            Get
                Return GetHeaderTableName(BookName5)
            End Get
        End Property

#End Region

#Region "Definicion de libro6"

        ''' <summary>
        ''' Transfer rows, keyed to a tax-summary row through OperacionId, carrying factor type and
        ''' rate besides tax and amount.
        ''' </summary>
        Private Const m_BookName6 As String = "RecepcionPagosTraslado"

        Shared ReadOnly Property BookName6 As String
            Get
                Return m_BookName6
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName6 As String
            Get
                Return GetHeaderTableName(BookName6)
            End Get
        End Property

#End Region

#Region "Comunes"

        ''' <summary>
        ''' Returns an empty string without querying when CONFIG is Nothing or ConnectionString is
        ''' empty, so callers can test the name with String.IsNullOrEmpty before building any SQL.
        ''' </summary>
        Private Function GetHeaderTableName(ByVal book As String) As String
            Dim tabla As String = String.Empty
            If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                Dim cls As New eBOOK.DataLayer.CLS_MAESTRA
                tabla = cls.GetHeaderTableName(book)
            Else
            End If
            Return tabla
        End Function

        ''' <summary>
        ''' Answers whether an object of that name exists in sysobjects, which lists objects of
        ''' every type, by running an IF EXISTS script that selects 1 or 0; the scalar converts to
        ''' Boolean, so 1 gives True. Any failure is rethrown as a plain Exception carrying only the
        ''' original message.
        ''' </summary>
        Private Function VerifyIfStoredExist(ByVal StoredName As String) As Boolean
            Try
                Dim result As Boolean
                Dim sql As New Text.StringBuilder
                With sql
                    ' Single quotes in the name are doubled so a name containing an apostrophe
                    ' stays one string literal.
                    .AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & Replace(StoredName, "'", "''") & "') BEGIN")
                    .AppendLine("SELECT 1")
                    .AppendLine("END")
                    .AppendLine("ELSE BEGIN")
                    .AppendLine("SELECT 0")
                    .AppendLine("END")
                End With
                result = SqlHelper.ExecuteScalar(sql.ToString, ConnectionString)
                Return result
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Checks that every character is a digit; Nothing and the empty string both pass because
        ''' there is no character to reject, and Char.IsDigit also accepts non-ASCII decimal digits.
        ''' Example: "123" passes, "12a" fails at 'a'.
        ''' </summary>
        Private Shared Function SoloDigitos(ByVal valor As String) As Boolean
            If valor Is Nothing Then Return True
            For Each c As Char In valor
                If Not Char.IsDigit(c) Then Return False
            Next
            Return True
        End Function

#End Region


#Region "Métodos específicos"

        ''' <summary>
        ''' Finds a live payment (num_doc &gt; 0) with the given control number and maps only the
        ''' first row, so with duplicates the database's row order decides. Returns Nothing when the
        ''' payment table is unknown or nothing matches.
        ''' </summary>
        Public Function GetPagoByNoDeControl(NoDeControl As String) As CLS_Pago

            GetPagoByNoDeControl = Nothing
            Try
                Dim pag As CLS_Pago = Nothing
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblPAGOMAESTROS As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblPAGOMAESTROS) Then
                    ' Apostrophes in the control number are doubled inside the literal; the
                    ' NUM_DOC condition hides payments suppressed by negation.
                    Dim query As String = String.Format("Select * from {0} where NoDeControl = '{1}' and num_doc>0", tblPAGOMAESTROS, Replace(NoDeControl, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' GetEntityObject2 also loads the payment's documents and taxes, so this
                        ' one lookup triggers further queries.
                        pag = GetEntityObject2(dt.Rows(0))
                    End If
                End If
                Return pag
            Catch ex As Exception
                Throw ex
            End Try

        End Function


        ''' <summary>
        ''' Walks from a payment to the voucher header of one of its related documents in three
        ''' queries, and each success replaces result, so the returned row's columns depend on how
        ''' far it got: fechapago only, cve_bloq only, or NUM_DOC, BOOKID and FOLIOSERIES. Returns
        ''' Nothing when the payment is not found; callers must check which columns the row has.
        ''' </summary>
        Public Function PagoActual(ByVal ID As Integer) As DataRow
            Dim result As DataRow = Nothing
            Try
                Dim cls As New CLS_MAESTRA With {
                     .ConnectionString = ConnectionString
                }
                Dim tblPAGOREL As String = cls.GetHeaderTableName(m_BookName3)
                Dim tblPAGOMAESTROS As String = cls.GetHeaderTableName(m_BookName2)
                ' Both the payment table and the related-document table must resolve, otherwise
                ' Nothing is returned without any query.
                If Not String.IsNullOrEmpty(tblPAGOREL) And Not String.IsNullOrEmpty(tblPAGOMAESTROS) Then
                    Dim query As String = String.Format("SELECT fechapago FROM {0} WHERE NUM_DOC={1}", tblPAGOMAESTROS, ID)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        result = dt.Rows(0)
                        ' The block name is built from the payment date: the year followed by the
                        ' month padded to two digits by "0#", so month 3 contributes "03". Only an
                        ' active block (estatus 'A') counts, and its cve_bloq picks the DBENC
                        ' table searched next.
                        Dim query2 As String = String.Format("select cve_bloq from dbconf_bloq where rtrim(des_bloq) = 'eFact_Cfds{0}{1}' and estatus = 'A'", Year(result("fechapago")), Format(Month(result("fechapago")), "0#"))
                        Dim dt2 As DataTable = ExecuteDatatable(query2, Nothing, Nothing)
                        If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                            result = dt2.Rows(0)
                            ' cve_bloq is used twice, as the literal BOOKID column and as the
                            ' suffix of the DBENC table joined on the related document's UUID.
                            ' Only the first row is kept, so with several related documents the
                            ' database's order decides which voucher is returned.
                            Dim InQuery As String = String.Format("SELECT C.NUM_DOC,{0}  AS BOOKID,C.FOLIOSERIES FROM {1} PR LEFT OUTER JOIN {2} PP ON PR.OPERACIONID=PP.NUM_DOC LEFT OUTER JOIN DBENC{3} C ON PR.IdDocumento=C.UUID WHERE PP.NUM_DOC={4} ", result("cve_bloq"), tblPAGOREL, tblPAGOMAESTROS, result("cve_bloq"), ID)
                            Dim dt3 As DataTable = ExecuteDatatable(InQuery, Nothing, Nothing)
                            If dt3 IsNot Nothing AndAlso dt3.Rows.Count > 0 Then result = dt3.Rows(0)
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns the payment's CuentaPago, or an empty string when the table is unknown, the
        ''' payment is missing or the column is NULL. There is no sign filter, so passing a negated
        ''' ID still reads the suppressed row.
        ''' </summary>
        Public Function CuentaPago(ByVal ID As Integer) As String
            Dim result As String = ""
            Try
                Dim cls As New CLS_MAESTRA With {
                     .ConnectionString = ConnectionString
                }
                Dim tblPagoMaestro As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblPagoMaestro) Then
                    Dim query As String = String.Format("Select CuentaPago from {0} where NUM_DOC = {1}", tblPagoMaestro, ID)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("CuentaPago")) Then
                        Dim dr As DataRow = dt.Rows(0)
                        result = dr("CuentaPago")
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Suppresses a payment and what hangs from it by negating NUM_DOC in five tables within
        ''' one transaction: the payment, its related documents, the voucher header in the book
        ''' named by ComprobanteBookId, the matching eFact_SPAG09 rows and the ePoliza rows they
        ''' point to. Returns 1 once the script has run, and 0 when the voucher's block is not found
        ''' or any exception is raised, since the Catch block is empty.
        ''' </summary>
        Public Function SuprimirPago(ByVal ID As Integer) As Integer
            Dim result As Integer = 0
            Try
                Dim cls As New CLS_MAESTRA With {
                     .ConnectionString = ConnectionString
                }
                Dim tblPagoMaestro As String = cls.GetHeaderTableName(m_BookName2)
                ' DES_BLOQ of the block whose CVE_BLOQ equals the payment's ComprobanteBookId is
                ' the book name of the voucher header, which is then resolved to a table like any
                ' other book.
                Dim query As String = String.Format("SELECT DES_BLOQ FROM dbCONF_BLOQ WHERE CVE_BLOQ = (SELECT ComprobanteBookId FROM {0} WHERE NUM_DOC = {1})", tblPagoMaestro, ID)
                Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    Dim tblFact_Cabecera As String = dr("DES_BLOQ")
                    Dim tblDoctoRel As String = cls.GetHeaderTableName(m_BookName3)
                    Dim tblEPoliza As String = cls.GetHeaderTableName("ePoliza")
                    Dim tblPolizaFactura As String = cls.GetHeaderTableName("eFact_SPAG09")
                    Dim tblEncFactura As String = cls.GetHeaderTableName(tblFact_Cabecera)
                    Dim sql As New StringBuilder
                    With sql
                        ' XACT_ABORT makes any runtime error roll back the whole transaction, so
                        ' the five updates apply together or not at all.
                        .AppendLine("SET XACT_ABORT ON")
                        .AppendLine("BEGIN TRANSACTION")
                        ' Both variables are read before any update: @FolioNumber is found through
                        ' M.NUM_DOC = @ComprobanteId, which would match nothing once the header's
                        ' NUM_DOC is negated two statements later.
                        .AppendLine($"DECLARE @ComprobanteId AS int = (SELECT ComprobanteId FROM {tblPagoMaestro} WHERE NUM_DOC = {ID})")
                        .AppendLine($"DECLARE @FolioNumber AS int = (SELECT top 1 FolioNumber FROM {tblEncFactura} M INNER JOIN {tblPagoMaestro} PA ON M.NUM_DOC = PA.ComprobanteId WHERE M.NUM_DOC = @ComprobanteId)")
                        .AppendLine($"UPDATE {tblPagoMaestro} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {ID}")
                        .AppendLine($"UPDATE {tblDoctoRel} SET NUM_DOC = (NUM_DOC * -1) WHERE OperacionID = {ID}")
                        ' The payment row's NUM_DOC is already negative here, but the join goes
                        ' through PA.ComprobanteId, which the earlier update left unchanged.
                        .AppendLine($"UPDATE M SET M.NUM_DOC = (M.NUM_DOC * -1) FROM {tblEncFactura} M INNER JOIN {tblPagoMaestro} PA ON M.NUM_DOC = PA.ComprobanteId WHERE M.NUM_DOC = @ComprobanteId")
                        ' FolioNumber itself is never negated, so this statement and the next
                        ' still reach their rows after the header update.
                        .AppendLine($"UPDATE PF SET PF.NUM_DOC = (PF.NUM_DOC * -1) FROM {tblPolizaFactura} PF INNER JOIN {tblEncFactura} M ON PF.FolioNumber = M.FolioNumber WHERE PF.FolioNumber = @FolioNumber")
                        ' ePoliza rows are reached through cxcFolioPoliza of the eFact_SPAG09
                        ' rows, whose FolioNumber still equals @FolioNumber after their NUM_DOC
                        ' was negated.
                        .AppendLine($"UPDATE EP SET EP.NUM_DOC = (EP.NUM_DOC * -1) FROM {tblEPoliza} EP INNER JOIN {tblPolizaFactura} PF ON EP.FolioPoliza = PF.cxcFolioPoliza WHERE PF.FolioNumber = @FolioNumber")
                        .AppendLine("COMMIT TRANSACTION")
                    End With
                    SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)
                    result = 1
                End If
            Catch ex As Exception
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns what is needed to mail a payment's voucher: the voucher header from dbENC plus
        ''' the payment's ComprobanteBookId, with the client's Email matched by ReceptorRFC. When
        ''' that header is missing it returns the payment row holding only ComprobanteBookId and
        ''' ComprobanteId; when the payment or its tables are missing it returns Nothing.
        ''' </summary>
        Public Function EmailPago(IdP As Integer) As DataRow
            Dim dr As DataRow = Nothing
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                    }
                Dim tblPAGOREL As String = cls.GetHeaderTableName(m_BookName3)
                Dim tblP As String = cls.GetHeaderTableName(m_BookName2)
                Dim tblClients As String = cls.GetHeaderTableName("eclient")
                If Not String.IsNullOrEmpty(tblPAGOREL) And Not String.IsNullOrEmpty(tblP) Then
                    Dim Q As String = String.Format("Select P.ComprobanteBookId,P.ComprobanteId from {0} P  where P.NUM_DOC = {1}", tblP, IdP)
                    Dim dt As DataTable = ExecuteDatatable(Q, Nothing, Nothing)
                    If dt IsNot Nothing And dt.Rows.Count > 0 Then
                        dr = dt.Rows(0)
                        ' Both values are read as strings and spliced into the next query, where
                        ' bookid both names the dbENC table and is echoed back as
                        ' ComprobanteBookID.
                        Dim bookid As String = dr("ComprobanteBookId")
                        Dim Num_Doc As String = dr("ComprobanteId")
                        Dim Qretur As String
                        ' The left outer join keeps the header even without a matching client, in
                        ' which case Email is DBNull.
                        Qretur = String.Format("select C.NUM_DOC, Cli.Email,C.OperationType,C.FolioSeries,C.ReceptorRFC,{0} as ComprobanteBookID from dbENC{1} C left outer join {2} Cli on C.ReceptorRFC = Cli.RFC where C.NUM_DOC = {3}", bookid, bookid, tblClients, Num_Doc)
                        Dim OperType As DataTable = ExecuteDatatable(Qretur, Nothing, Nothing)
                        If OperType IsNot Nothing AndAlso OperType.Rows.Count > 0 Then
                            dr = OperType.Rows(0)
                        End If
                        Return dr
                    End If
                End If
                Return Nothing
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Declared without a return type, so it returns Object: a DataRow with CFDXML, or Nothing.
        ''' The payment's ComprobanteBookId selects, through dbMaestra.tab_enc, the table in which a
        ''' voucher with the given UUID is looked up, and a NULL CFDXML counts as not found.
        ''' </summary>
        Public Function GetCFDXMLFactByPago(ByVal Num_Doc As String, ByVal UUID As String)
            Dim result As DataRow = Nothing
            Try
                Dim cls As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblPagoMaestro As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblPagoMaestro) Then
                    ' The subquery must yield at most one ComprobanteBookId for the comparison to
                    ' run; NUM_DOC has no sign filter here.
                    Dim q_tabenc As String = String.Format("select tab_enc from dbMaestra where cve_bloq = (select ComprobanteBookId from {0} where num_doc = '{1}')", tblPagoMaestro, Replace(Num_Doc, "'", "''"))
                    Dim dt_tabenc As DataTable = ExecuteDatatable(q_tabenc, Nothing, Nothing)
                    If dt_tabenc IsNot Nothing AndAlso dt_tabenc.Rows.Count > 0 AndAlso Not IsDBNull(dt_tabenc.Rows(0).Item("tab_enc")) Then
                        Dim rowTabEnc As DataRow = dt_tabenc.Rows(0)
                        Dim tblEncFact As String = IIf(Not String.IsNullOrEmpty(rowTabEnc("tab_enc")), rowTabEnc("tab_enc"), 0)
                        Dim q As String = String.Format("select CFDXML from {0} where UUID = '{1}'", tblEncFact, Replace(UUID, "'", "''"))
                        Dim dt As DataTable = ExecuteDatatable(q, Nothing, Nothing)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item("CFDXML")) Then
                            result = dt.Rows(0)
                        End If
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns Object: a DataRow with CFDXML and UUID of the voucher of the payment whose
        ''' related documents carry OpID, or, when that second query finds nothing, the first row
        ''' holding only comprobantebookid. Returns Nothing when no related document for OpID has a
        ''' payment with a non-null book id.
        ''' </summary>
        Public Function GetXMLByOperationID(ByVal OpID As Integer)
            Dim result As DataRow = Nothing
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                    }
                Dim tblPagoRelacion As String = cls.GetHeaderTableName(m_BookName3)
                Dim tblPagoMaestro As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblPagoRelacion) And Not String.IsNullOrEmpty(tblPagoMaestro) Then
                    ' PR.operacionid is the payment NUM_DOC; the left join to the payment supplies
                    ' the voucher's book id, used next to name the dbENC table.
                    Dim q As String = String.Format("Select p.comprobantebookid from {0} PR left outer join {1} P on PR.operacionid = p.num_doc where(PR.operacionid = {2})", tblPagoRelacion, tblPagoMaestro, OpID)
                    Dim dt As DataTable = ExecuteDatatable(q, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item("comprobantebookid")) Then
                        result = dt.Rows(0)
                        ' Non-positive book ids are replaced by 0 before being spliced into the
                        ' table name; for example -5 becomes 0 and the next query reads dbENC0.
                        Dim bookid As String = IIf(result("ComprobanteBookId") > 0, result("ComprobanteBookId"), 0)
                        Dim Q_XML As String
                        ' Returns one row per related document, but all of them join the same
                        ' payment and so the same voucher; only the first is kept.
                        Q_XML = String.Format("Select CFDXML,UUID from {0} PR left outer join {1} P on PR.operacionid = p.num_doc left outer join dbENC{2} C on p.comprobanteid = c.num_doc where PR.operacionid = {3}", tblPagoRelacion, tblPagoMaestro, bookid, OpID)
                        Dim OperType As DataTable = ExecuteDatatable(Q_XML, Nothing, Nothing)
                        If OperType IsNot Nothing AndAlso OperType.Rows.Count > 0 Then
                            result = OperType.Rows(0)
                        End If
                    End If
                End If
                Return result

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Returns an Object holding the payment's ComprobanteBookId and ComprobanteId as a
        ''' DataRow, or Nothing. OpID is matched against the payment's own Num_Doc, and a negative
        ''' value matches nothing because of Num_Doc &gt; 0.
        ''' </summary>
        Public Function GetNum_DocBookIdByOperationID(ByVal OpID As Integer)
            Dim result As DataRow = Nothing
            Try
                Dim cls As New CLS_MAESTRA With {
                        .ConnectionString = ConnectionString
                    }
                Dim tblPagoMaestro As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblPagoMaestro) Then

                    Dim query As String = String.Format("Select ComprobanteBookId,ComprobanteId from {0} where Num_Doc = {1} And Num_Doc > 0;", tblPagoMaestro, OpID)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        result = dt.Rows(0)
                    End If
                End If

                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Lists live payments for an RFC; an empty Generated skips the IsGenerated filter, while
        ''' any other value, such as "1", is added as a quoted comparison. Each payment is fully
        ''' mapped with its documents and taxes.
        ''' </summary>
        Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblPagoMaestro As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblPagoMaestro) Then
                    Dim query As String = String.Format("select * from {0} where num_doc > 0 and RFC='{1}'", tblPagoMaestro, Replace(RFC, "'", "''"))
                    If Generated <> "" Then query &= String.Format(" and IsGenerated = '{0}'", Replace(Generated, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            result.Add(GetEntityObject2(dr))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the live related documents whose IdDocumento equals the UUID, ordered by
        ''' NUM_DOC, mapped through GetEntityObject3, which turns Serie, Folio and the amount
        ''' columns into strings with ToString so DBNull becomes an empty string.
        ''' </summary>
        Public Function GetDocumentsByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)
            Dim result As New List(Of CLS_DoctoRelacionado)
            Try
                Dim cls As New CLS_MAESTRA With {
                     .ConnectionString = ConnectionString
                }
                Dim tblDoctoRelacionado As String = cls.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(tblDoctoRelacionado) Then
                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (IdDocumento='{1}') order by num_doc;", tblDoctoRelacionado, Replace(UUID, "'", "''"))

                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            Dim cfd As CLS_DoctoRelacionado = GetEntityObject3(dr)
                            result.Add(cfd)
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same query as GetDocumentsByUUID, but rows go through GetEntityObj3, which passes Serie,
        ''' Folio, MonedaDR, MetodoDePagoDR and the three amount columns as raw column values
        ''' without ToString.
        ''' </summary>
        Public Function GetDocByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)
            Dim result As New List(Of CLS_DoctoRelacionado)
            Try
                Dim cls As New CLS_MAESTRA With {
                     .ConnectionString = ConnectionString
                }
                Dim tblDoctoRelacionado As String = cls.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(tblDoctoRelacionado) Then
                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (IdDocumento='{1}') order by num_doc;", tblDoctoRelacionado, Replace(UUID, "'", "''"))

                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            Dim cfd As CLS_DoctoRelacionado = GetEntityObj3(dr)
                            result.Add(cfd)
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Totals ImpPagado over the live related documents of the UUID whose payment's operation
        ''' row in eFact_SPAG09 has IsCancelled NULL or 0; the inner joins drop documents whose
        ''' payment or operation row is missing. Example: rows paying 100 and 50.5 give 150.5, while
        ''' no matching rows give a NULL sum and the method returns 0.
        ''' </summary>
        Public Function GetSaldoByUUID(ByVal UUID As String) As Double
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblDoctoRelacionado As String = cls.GetHeaderTableName(m_BookName3)
                Dim tblRecepcionPagosPago As String = cls.GetHeaderTableName(m_BookName2)
                Dim tblOperacion As String = cls.GetHeaderTableName("eFact_SPAG09")


                If Not String.IsNullOrEmpty(tblDoctoRelacionado) AndAlso Not String.IsNullOrEmpty(tblRecepcionPagosPago) Then
                    Dim strSqlQry As StringBuilder = New StringBuilder()

                    ' Each ImpPagado is cast to float with NULL counted as 0, so the Double
                    ' returned keeps fractions.
                    strSqlQry.AppendLine($"select SUM(cast(isnull(doc.ImpPagado,0) as float)) AS TotalPagado from {tblDoctoRelacionado} doc inner join {tblRecepcionPagosPago} pago on doc.OperacionID = pago.NUM_DOC  ")
                    strSqlQry.AppendLine($"inner join {tblOperacion} op on pago.OperacionID = op.NUM_DOC")
                    ' The UUID is quoted with doubled apostrophes; doc.num_doc > 0 leaves
                    ' suppressed documents out of the total.
                    strSqlQry.AppendLine($"where doc.num_doc > 0 and doc.IdDocumento='{Replace(UUID, "'", "''")}' and isnull(op.IsCancelled,0) = 0")

                    Dim dt As DataTable = ExecuteDatatable(strSqlQry.ToString, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' A zero total falls through to the final Return 0, so NULL and 0 both
                        ' come back as 0.
                        If Not IsDBNull(dt.Rows(0)("TotalPagado")) AndAlso Not dt.Rows(0)("TotalPagado") = 0 Then
                            Return dt.Rows(0)("TotalPagado")
                        End If
                    End If
                End If
                Return 0
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Builds a table of strings describing each live payment that pays the UUID: payment id,
        ''' document UUID, voucher UUID, date, amount, folio series and number, and cancellation
        ''' flag. The eight columns are added only when the first query returns rows, so an empty
        ''' result is a DataTable with no columns at all.
        ''' </summary>
        Public Function GetComprobantesByUUID(ByVal UUID As String) As DataTable
            Dim _Dt As New DataTable
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagosPago As String = cls.GetHeaderTableName(m_BookName2)
                Dim tblDoctoRelacionado As String = cls.GetHeaderTableName(m_BookName3)

                If Not String.IsNullOrEmpty(tblRecepcionPagosPago) Then
                    Dim strSqlQry As String = ""

                    ' The filter on B.IdDocumento returns only payments with a related-document
                    ' row for this UUID, one row per such document; ComprobanteId and
                    ' ComprobanteBookId go through ISNULL so the branch below can test them.
                    strSqlQry = String.Format("select A.NUM_DOC, A.FHA_ALTA, ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, B.ImpPagado, A.FechaPago from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento='{2}' and A.num_doc > 0", tblRecepcionPagosPago, tblDoctoRelacionado, Replace(UUID, "'", "''"))
                    Dim dt As DataTable
                    Try
                        dt = ExecuteDatatable(strSqlQry, Nothing, Nothing)
                    Catch ex As Exception
                        Throw ex
                    End Try
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        _Dt.Columns.Add("idPago", Type.GetType("System.String"))
                        _Dt.Columns.Add("UUID", Type.GetType("System.String"))
                        _Dt.Columns.Add("PUUID", Type.GetType("System.String"))
                        _Dt.Columns.Add("PFecha", Type.GetType("System.String"))
                        _Dt.Columns.Add("PImporte", Type.GetType("System.String"))
                        _Dt.Columns.Add("FolioSeries", Type.GetType("System.String"))
                        _Dt.Columns.Add("FolioNumber", Type.GetType("System.String"))
                        _Dt.Columns.Add("IsCancelled", Type.GetType("System.String"))

                        For Each dr As DataRow In dt.Rows
                            ' A non-blank book id means the payment has a voucher: its header in
                            ' dbENC of that book supplies UUID, folio and cancellation, and PFecha
                            ' is the payment date. If that header is not found, the payment is
                            ' left out of the result.
                            If dr("ComprobanteBookId").ToString.Trim <> "" Then
                                strSqlQry = String.Format("select UUID, InvoiceDate, FolioSeries, FolioNumber, IsCancelled from dbENC{0} where num_doc ={1}", dr("ComprobanteBookId"), dr("ComprobanteId"))
                                Dim dt2 As DataTable = ExecuteDatatable(strSqlQry, Nothing, Nothing)
                                If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                                    Dim _Dr As DataRow = _Dt.NewRow
                                    _Dr("idPago") = dr("NUM_DOC").ToString.Trim
                                    _Dr("UUID") = UUID
                                    _Dr("PUUID") = dt2.Rows(0)("UUID").ToString.Trim
                                    _Dr("PFecha") = dr("FechaPago").ToString.Trim
                                    _Dr("PImporte") = dr("ImpPagado").ToString.Trim
                                    _Dr("FolioSeries") = dt2.Rows(0)("FolioSeries").ToString.Trim
                                    _Dr("FolioNumber") = dt2.Rows(0)("FolioNumber").ToString.Trim
                                    _Dr("IsCancelled") = dt2.Rows(0)("IsCancelled").ToString.Trim
                                    _Dt.Rows.Add(_Dr)
                                End If
                            Else
                                'No existe Num_doc con comprobantes relacionados
                                Dim _Dr As DataRow = _Dt.NewRow
                                ' Without a voucher, PUUID is empty, PFecha falls back to the
                                ' payment's creation date FHA_ALTA, and the folio and cancellation
                                ' columns stay DBNull.
                                _Dr("idPago") = dr("NUM_DOC").ToString.Trim
                                _Dr("UUID") = UUID
                                _Dr("PUUID") = ""
                                _Dr("PFecha") = dr("FHA_ALTA").ToString.Trim
                                _Dr("PImporte") = dr("ImpPagado").ToString.Trim
                                _Dt.Rows.Add(_Dr)
                            End If
                        Next
                    End If
                End If
                Return _Dt
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the header whose OperacionGenericId matches, with its payments loaded, or
        ''' Nothing when no live row exists.
        ''' </summary>
        Public Function GetComplementoByGenericId(ByVal GenericOperationId As Integer) As CLS_RecepcionPagosInfo
            Dim result As CLS_RecepcionPagosInfo = Nothing
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }

                Dim tblRecepcionPagos As String = cls.GetHeaderTableName(BookName)
                Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionGenericId={1});", tblRecepcionPagos, GenericOperationId)
                Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    result = GetEntityObject(dt.Rows(0))
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' top(1) keeps the list to at most one payment: the first live, generated payment carrying
        ''' that operation number.
        ''' </summary>
        Public Function GetComplementoByNumOperacion2(ByVal NumOperacion As String) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagosPago As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblRecepcionPagosPago) Then
                    Dim query As String = String.Format("select top(1) * from {0} where (num_doc > 0) and (NumOperacion='{1}' and isGenerated = 1);", tblRecepcionPagosPago, Replace(NumOperacion, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            result.Add(GetEntityObject2(dr))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up the header by OperacionId and OperacionBookId; unlike GetComplementoByGenericId
        ''' it returns a new empty CLS_RecepcionPagosInfo instead of Nothing when nothing matches,
        ''' so callers must test its fields rather than the reference.
        ''' </summary>
        Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_RecepcionPagosInfo
            Dim result As New CLS_RecepcionPagosInfo
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }

                Dim tblRecepcionPagos As String = cls.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(tblRecepcionPagos) Then
                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1} and OperacionBookId={2});", tblRecepcionPagos, OperationId, OperationBookId)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        result = GetEntityObject(dt.Rows(0))
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a header row and eagerly loads its payments, so building one header runs the whole
        ''' chain of child queries; NULL OperacionBookId and OperacionGenericId become 0, while
        ''' OperacionId is taken as stored.
        ''' </summary>
        Private Function GetEntityObject(ByVal row As DataRow) As CLS_RecepcionPagosInfo
            Dim cfd As CLS_RecepcionPagosInfo = Nothing
            If Not row Is Nothing Then
                cfd = New CLS_RecepcionPagosInfo
                With cfd
                    .Id = row(multiBOOKS_HEADER_FIELDS.NUM_DOC)
                    .Version = row("Version").ToString
                    .Pagos = New List(Of CLS_Pago)
                    ' Payments point to the header through OperacionId = header NUM_DOC, which is
                    ' why .Id must be assigned before this call.
                    .Pagos = GetComplementoByOperationId2(.Id)
                    .OperacionId = row("OperacionId")
                    .OperacionBookId = IIf(Not IsDBNull(row("OperacionBookId")), row("OperacionBookId"), 0)
                    .OperacionGenericId = IIf(Not IsDBNull(row("OperacionGenericId")), row("OperacionGenericId"), 0)

                End With
            End If
            Return cfd
        End Function

        ''' <summary>
        ''' Returns the live payments whose OperacionId is the given header NUM_DOC, each fully
        ''' mapped with documents and taxes.
        ''' </summary>
        Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagosPago As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblRecepcionPagosPago) Then
                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tblRecepcionPagosPago, OperationId)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            result.Add(GetEntityObject2(dr))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a payment row, substituting "" for NULL text, "1" for a NULL exchange rate and "0"
        ''' for NULL amounts, ids and IsGenerated. The Id is set before the children are loaded
        ''' because documents and taxes are found by OperacionId equal to this Id.
        ''' </summary>
        Private Function GetEntityObject2(ByVal row As DataRow) As CLS_Pago
            Dim cfd As CLS_Pago = Nothing
            If Not row Is Nothing Then
                cfd = New CLS_Pago
                With cfd
                    .Id = row(multiBOOKS_HEADER_FIELDS.NUM_DOC)
                    ' CuentaPago is the one text field that is also trimmed.
                    .CuentaPago = IIf(IsDBNull(row("CuentaPago")), "", row("CuentaPago").ToString.Trim)
                    .FechaPago = IIf(IsDBNull(row("FechaPago")), "", row("FechaPago"))
                    .FormaDePagoP = IIf(IsDBNull(row("FormaDePagoP")), "", row("FormaDePagoP"))
                    .MonedaP = IIf(IsDBNull(row("MonedaP")), "", row("MonedaP"))
                    .TipoCambioP = IIf(IsDBNull(row("TipoCambioP")), "1", row("TipoCambioP"))
                    .Monto = IIf(IsDBNull(row("Monto")), "0", row("Monto"))
                    .NumOperacion = IIf(IsDBNull(row("NumOperacion")), "", row("NumOperacion"))
                    .RfcEmisorCtaOrd = IIf(IsDBNull(row("RfcEmisorCtaOrd")), "", row("RfcEmisorCtaOrd"))
                    .NomBancoOrdExt = IIf(IsDBNull(row("NomBancoOrdExt")), "", row("NomBancoOrdExt"))
                    .CtaOrdenante = IIf(IsDBNull(row("CtaOrdenante")), "", row("CtaOrdenante"))
                    .RfcEmisorCtaBen = IIf(IsDBNull(row("RfcEmisorCtaBen")), "", row("RfcEmisorCtaBen"))
                    .CtaBeneficiario = IIf(IsDBNull(row("CtaBeneficiario")), "", row("CtaBeneficiario"))
                    .TipoCadPago = IIf(IsDBNull(row("TipoCadPago")), "", row("TipoCadPago"))
                    .CertPago = IIf(IsDBNull(row("CertPago")), "", row("CertPago"))
                    .CadPago = IIf(IsDBNull(row("CadPago")), "", row("CadPago"))
                    .SelloPago = IIf(IsDBNull(row("SelloPago")), "", row("SelloPago"))
                    .Documentos = New List(Of CLS_DoctoRelacionado)
                    .Documentos = GetComplementoByOperationId3(.Id)
                    .Impuestos = New List(Of CLS_Impuestos)
                    .Impuestos = GetComplementoByOperationId4(.Id)
                    .RFC = IIf(IsDBNull(row("RFC")), "", row("RFC"))
                    .IsGenerated = IIf(IsDBNull(row("IsGenerated")), "0", row("IsGenerated"))
                    .ComprobanteId = IIf(IsDBNull(row("ComprobanteId")), "0", row("ComprobanteId"))
                    .ComprobanteBookId = IIf(IsDBNull(row("ComprobanteBookId")), "0", row("ComprobanteBookId"))
                    .OperacionId = IIf(IsDBNull(row("OperacionId")), "0", row("OperacionId"))
                    .TotalPropina = IIf(IsDBNull(row("TotalPropina")), "0", row("TotalPropina"))
                    .GranTotalPago = IIf(IsDBNull(row("GranTotalPago")), "0", row("GranTotalPago"))
                    .NoDeControl = IIf(IsDBNull(row("NoDeControl")), "", row("NoDeControl"))
                End With
            End If
            Return cfd
        End Function
        ''' <summary>
        ''' Returns the live related documents of one payment, mapped with GetEntityObject3.
        ''' </summary>
        Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of CLS_DoctoRelacionado)
            Dim result As New List(Of CLS_DoctoRelacionado)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblDoctoRelacionado As String = cls.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(tblDoctoRelacionado) Then

                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tblDoctoRelacionado, OperationId)

                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            Dim cfd As CLS_DoctoRelacionado = GetEntityObject3(dr)
                            result.Add(cfd)
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Serie, Folio, MonedaDR, MetodoDePagoDR and the three saldo amounts use ToString, so NULL
        ''' becomes ""; TipoCambioDR and NumParcialidad default to "", the tip fields and GranTotal
        ''' to "0", while IdDocumento and OperacionId are assigned raw.
        ''' </summary>
        Private Function GetEntityObject3(ByVal row As DataRow) As CLS_DoctoRelacionado
            Dim cfd As CLS_DoctoRelacionado = Nothing
            If Not row Is Nothing Then
                cfd = New CLS_DoctoRelacionado
                With cfd
                    .Id = row(multiBOOKS_HEADER_FIELDS.NUM_DOC)
                    .IdDocumento = row("IdDocumento")
                    .Serie = row("Serie").ToString
                    .Folio = row("Folio").ToString
                    .MonedaDR = row("MonedaDR").ToString
                    .TipoCambioDR = IIf(Not IsDBNull(row("TipoCambioDR")), row("TipoCambioDR"), "")
                    .MetodoDePagoDR = row("MetodoDePagoDR").ToString
                    .NumParcialidad = IIf(Not IsDBNull(row("NumParcialidad")), row("NumParcialidad"), "")
                    .ImpSaldoAnt = row("ImpSaldoAnt").ToString
                    .ImpPagado = row("ImpPagado").ToString
                    .ImpSaldoInsoluto = row("ImpSaldoInsoluto").ToString
                    .OperacionId = row("OperacionId")
                    .PropinaAnt = IIf(Not IsDBNull(row("PropinaAnt")), row("PropinaAnt"), "0")
                    .PropinaPagada = IIf(Not IsDBNull(row("PropinaPagada")), row("PropinaPagada"), "0")
                    .PropinaInsoluto = IIf(Not IsDBNull(row("PropinaInsoluto")), row("PropinaInsoluto"), "0")
                    .GranTotal = IIf(Not IsDBNull(row("GranTotal")), row("GranTotal"), "0")
                End With
            End If
            Return cfd
        End Function

        ''' <summary>
        ''' Same mapping as GetEntityObject3 but without ToString on the text and amount columns, so
        ''' their values reach the entity as stored.
        ''' </summary>
        Private Function GetEntityObj3(ByVal row As DataRow) As CLS_DoctoRelacionado
            Dim cfd As CLS_DoctoRelacionado = Nothing
            If Not row Is Nothing Then
                cfd = New CLS_DoctoRelacionado
                With cfd
                    .Id = row(multiBOOKS_HEADER_FIELDS.NUM_DOC)
                    .IdDocumento = row("IdDocumento")
                    .Serie = row("Serie")
                    .Folio = row("Folio")
                    .MonedaDR = row("MonedaDR")
                    .TipoCambioDR = IIf(Not IsDBNull(row("TipoCambioDR")), row("TipoCambioDR"), "")
                    .MetodoDePagoDR = row("MetodoDePagoDR")
                    .NumParcialidad = IIf(Not IsDBNull(row("NumParcialidad")), row("NumParcialidad"), "")
                    .ImpSaldoAnt = row("ImpSaldoAnt")
                    .ImpPagado = row("ImpPagado")
                    .ImpSaldoInsoluto = row("ImpSaldoInsoluto")
                    .OperacionId = row("OperacionId")
                    .PropinaAnt = IIf(Not IsDBNull(row("PropinaAnt")), row("PropinaAnt"), "0")
                    .PropinaPagada = IIf(Not IsDBNull(row("PropinaPagada")), row("PropinaPagada"), "0")
                    .PropinaInsoluto = IIf(Not IsDBNull(row("PropinaInsoluto")), row("PropinaInsoluto"), "0")
                    .GranTotal = IIf(Not IsDBNull(row("GranTotal")), row("GranTotal"), "0")
                End With
            End If
            Return cfd
        End Function

        ''' <summary>
        ''' Returns the live tax-summary rows of a payment, each with its retentions and transfers
        ''' loaded.
        ''' </summary>
        Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of CLS_Impuestos)
            Dim result As New List(Of CLS_Impuestos)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblImpuestos As String = cls.GetHeaderTableName(m_BookName4)
                If Not String.IsNullOrEmpty(tblImpuestos) Then
                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tblImpuestos, OperationId)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            result.Add(GetEntityObject4(dr))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The totals are assigned without a NULL check; the summary's own Id is the OperacionId
        ''' that its retention and transfer rows point to, so it is set first.
        ''' </summary>
        Private Function GetEntityObject4(ByVal row As DataRow) As CLS_Impuestos
            Dim cfd As CLS_Impuestos = Nothing
            If Not row Is Nothing Then
                cfd = New CLS_Impuestos
                With cfd
                    .Id = row(multiBOOKS_HEADER_FIELDS.NUM_DOC)
                    .TotalImpuestosRetenidos = row("TotalImpuestosRetenidos")
                    .TotalImpuestosTrasladados = row("TotalImpuestosTrasladados")
                    .Retenciones = New List(Of CLS_Retencion)
                    .Retenciones = GetComplementoByOperationId5(.Id)
                    .Traslados = New List(Of CLS_Traslado)
                    .Traslados = GetComplementoByOperationId6(.Id)
                End With
            End If
            Return cfd
        End Function

        ''' <summary>
        ''' Returns the live retention rows whose OperacionId is the given tax-summary NUM_DOC.
        ''' </summary>
        Public Function GetComplementoByOperationId5(ByVal OperationId As Integer) As List(Of CLS_Retencion)
            Dim result As New List(Of CLS_Retencion)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRetenciones As String = cls.GetHeaderTableName(m_BookName5)
                If Not String.IsNullOrEmpty(tblRetenciones) Then
                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tblRetenciones, OperationId)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            result.Add(GetEntityObject5(dr))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Tax and amount are assigned as raw values; no NULL defaults apply here.
        ''' </summary>
        Private Function GetEntityObject5(ByVal row As DataRow) As CLS_Retencion
            Dim cfd As CLS_Retencion = Nothing
            If Not row Is Nothing Then
                cfd = New CLS_Retencion
                With cfd
                    .Id = row(multiBOOKS_HEADER_FIELDS.NUM_DOC)
                    .Impuesto = row("Impuesto")
                    .Importe = row("Importe")
                End With
            End If
            Return cfd
        End Function

        ''' <summary>
        ''' Returns the live transfer rows whose OperacionId is the given tax-summary NUM_DOC.
        ''' </summary>
        Public Function GetComplementoByOperationId6(ByVal OperationId As Integer) As List(Of CLS_Traslado)
            Dim result As New List(Of CLS_Traslado)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblTraslados As String = cls.GetHeaderTableName(m_BookName6)
                If Not String.IsNullOrEmpty(tblTraslados) Then
                    Dim query As String = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tblTraslados, OperationId)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            result.Add(GetEntityObject6(dr))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Tax, factor type, rate and amount are assigned as raw values with no NULL defaults.
        ''' </summary>
        Private Function GetEntityObject6(ByVal row As DataRow) As CLS_Traslado
            Dim cfd As CLS_Traslado = Nothing
            If Not row Is Nothing Then
                cfd = New CLS_Traslado
                With cfd
                    .Id = row(multiBOOKS_HEADER_FIELDS.NUM_DOC)
                    .Impuesto = row("Impuesto")
                    .TipoFactor = row("TipoFactor")
                    .TasaOCuota = row("TasaOCuota")
                    .Importe = row("Importe")
                End With
            End If
            Return cfd
        End Function

        ''' <summary>
        ''' Fetches one payment by exact NUM_DOC with no sign filter, so a negative id returns the
        ''' suppressed row. When nothing matches, a new empty CLS_Pago is returned, not Nothing.
        ''' </summary>
        Public Function GetComplementoByNumDoc(ByVal NumDoc As Integer) As CLS_Pago
            Try
                Dim cfd As New CLS_Pago
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagosPago As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblRecepcionPagosPago) Then
                    Dim query As String = String.Format("select * from {0} where (NUM_DOC={1});", tblRecepcionPagosPago, NumDoc)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        cfd = GetEntityObject2(dt.Rows(0))
                    End If
                End If
                Return cfd
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' List form of GetComplementoByNumDoc: the same unfiltered NUM_DOC match, returning an
        ''' empty list when nothing matches.
        ''' </summary>
        Public Function GetComplementoByNumDocmMulti(ByVal NumDoc As Integer) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagosPago As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblRecepcionPagosPago) Then
                    Dim query As String = String.Format("Select * From {0} Where NUM_DOC={1};", tblRecepcionPagosPago, NumDoc)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            result.Add(GetEntityObject2(dr))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts a header with Version, OperacionId and OperacionBookId only, so
        ''' OperacionGenericId is not written; Version goes with field type 0, the others with their
        ''' own FIELDTYPE codes, and InsertinBook's result is returned unchanged.
        ''' </summary>
        Public Function Insert(ByVal RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)

                With RecepcionPagos
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Version, .Version, 0))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.OperacionId, .OperacionId, multiBOOKS_HEADER_FIELDS.OperacionId_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.OperacionBookId, .OperacionBookId, multiBOOKS_HEADER_FIELDS.OperacionBookId_FIELDTYPE))
                End With
                'Hacemos la inserción.
                Return Functions.InsertinBook(m_BookName, fv, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Only Version changes, with NUM_DOC included as the key. Returns the header's Id when
        ''' UpdateinBook gives a value above 0, otherwise 0; for example Id 42 with a result of 1
        ''' returns 42.
        ''' </summary>
        Public Function Update(ByVal RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With RecepcionPagos
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NUM_DOC, .Id, multiBOOKS_HEADER_FIELDS.NUM_DOC_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Version, .Version, 0))
                End With
                Dim id_RecepcionPagos As Integer = Functions.UpdateinBook(m_BookName, fv, Nothing, RecepcionPagos.Id, ConnectionString)
                Return IIf(id_RecepcionPagos > 0, RecepcionPagos.Id, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts a payment with its bank, seal and total fields and its parent OperacionId;
        ''' IsGenerated, ComprobanteId and ComprobanteBookId are left out and are set later by
        ''' UpdatePagoGen. Account, chain and seal fields use the cadena type code.
        ''' </summary>
        Public Function Insert2(ByVal Pago As CLS_Pago) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Pago
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CuentaPago, .CuentaPago, multiBOOKS_HEADER_FIELDS.CuentaPago_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.FechaPago, .FechaPago, multiBOOKS_HEADER_FIELDS.FechaPago_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.FormaDePagoP, .FormaDePagoP, multiBOOKS_HEADER_FIELDS.FormaDePagoP_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.MonedaP, .MonedaP, multiBOOKS_HEADER_FIELDS.MonedaP_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoCambioP, .TipoCambioP, multiBOOKS_HEADER_FIELDS.TipoCambioP_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Monto, .Monto, multiBOOKS_HEADER_FIELDS.Monto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NumOperacion, .NumOperacion, multiBOOKS_HEADER_FIELDS.NumOperacion_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.RfcEmisorCtaOrd, .RfcEmisorCtaOrd, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NomBancoOrdExt, .NomBancoOrdExt, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CtaOrdenante, .CtaOrdenante, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.RfcEmisorCtaBen, .RfcEmisorCtaBen, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CtaBeneficiario, .CtaBeneficiario, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoCadPago, .TipoCadPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CertPago, .CertPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CadPago, .CadPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.SelloPago, .SelloPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.OperacionId, .OperacionId, multiBOOKS_HEADER_FIELDS.OperacionId_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.RFC, .RFC, multiBOOKS_HEADER_FIELDS.RFC_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TotalPropina, .TotalPropina, multiBOOKS_HEADER_FIELDS.TotalPropina_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.GranTotalPago, .GranTotalPago, multiBOOKS_HEADER_FIELDS.GranTotalPago_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NoDeControl, .NoDeControl, multiBOOKS_HEADER_FIELDS.cadena))

                End With
                'Hacemos la inserción.
                Return Functions.InsertinBook(m_BookName2, fv, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Rewrites a payment's data fields but leaves OperacionId, RFC, NoDeControl, IsGenerated
        ''' and the voucher link as stored. Returns Pago.Id on a positive UpdateinBook result, else
        ''' 0.
        ''' </summary>
        Public Function Update2(ByVal Pago As CLS_Pago) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Pago
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NUM_DOC, .Id, multiBOOKS_HEADER_FIELDS.NUM_DOC_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CuentaPago, .CuentaPago, multiBOOKS_HEADER_FIELDS.CuentaPago_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.FechaPago, .FechaPago, multiBOOKS_HEADER_FIELDS.FechaPago_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.FormaDePagoP, .FormaDePagoP, multiBOOKS_HEADER_FIELDS.FormaDePagoP_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.MonedaP, .MonedaP, multiBOOKS_HEADER_FIELDS.MonedaP_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoCambioP, .TipoCambioP, multiBOOKS_HEADER_FIELDS.TipoCambioP_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Monto, .Monto, multiBOOKS_HEADER_FIELDS.Monto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NumOperacion, .NumOperacion, multiBOOKS_HEADER_FIELDS.NumOperacion_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.RfcEmisorCtaOrd, .RfcEmisorCtaOrd, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NomBancoOrdExt, .NomBancoOrdExt, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CtaOrdenante, .CtaOrdenante, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.RfcEmisorCtaBen, .RfcEmisorCtaBen, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CtaBeneficiario, .CtaBeneficiario, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoCadPago, .TipoCadPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CertPago, .CertPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CadPago, .CadPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.SelloPago, .SelloPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TotalPropina, .TotalPropina, multiBOOKS_HEADER_FIELDS.TotalPropina_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.GranTotalPago, .GranTotalPago, multiBOOKS_HEADER_FIELDS.GranTotalPago_FIELDTYPE))

                End With
                Dim id_RecepcionPagos As Integer = Functions.UpdateinBook(m_BookName2, fv, Nothing, Pago.Id, ConnectionString)
                Return IIf(id_RecepcionPagos > 0, Pago.Id, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts a related document tied to its payment through OperacionId; InsertinBook's
        ''' result is returned unchanged.
        ''' </summary>
        Public Function Insert3(ByVal Doc As CLS_DoctoRelacionado) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Doc
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.IdDocumento, .IdDocumento, multiBOOKS_HEADER_FIELDS.IdDocumento_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Serie, .Serie, multiBOOKS_HEADER_FIELDS.Serie_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Folio, .Folio, multiBOOKS_HEADER_FIELDS.Folio_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.MonedaDR, .MonedaDR, multiBOOKS_HEADER_FIELDS.MonedaDR_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoCambioDR, .TipoCambioDR, multiBOOKS_HEADER_FIELDS.TipoCambioDR_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.MetodoDePagoDR, .MetodoDePagoDR, multiBOOKS_HEADER_FIELDS.MetodoDePagoDR_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NumParcialidad, .NumParcialidad, multiBOOKS_HEADER_FIELDS.NumParcialidad_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ImpSaldoAnt, .ImpSaldoAnt, multiBOOKS_HEADER_FIELDS.ImpSaldoAnt_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ImpPagado, .ImpPagado, multiBOOKS_HEADER_FIELDS.ImpPagado_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ImpSaldoInsoluto, .ImpSaldoInsoluto, multiBOOKS_HEADER_FIELDS.ImpSaldoInsoluto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.OperacionId, .OperacionId, multiBOOKS_HEADER_FIELDS.OperacionId_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.PropinaAnt, .PropinaAnt, multiBOOKS_HEADER_FIELDS.PropinaAnt_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.PropinaPagada, .PropinaPagada, multiBOOKS_HEADER_FIELDS.PropinaPagada_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.PropinaInsoluto, .PropinaInsoluto, multiBOOKS_HEADER_FIELDS.PropinaInsoluto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.GranTotal, .GranTotal, multiBOOKS_HEADER_FIELDS.GranTotal_FIELDTYPE))
                End With
                'Hacemos la inserción.
                Return Functions.InsertinBook(m_BookName3, fv, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Updates every data field except OperacionId, so a document cannot be moved to another
        ''' payment here; unlike Update and Update2 it returns UpdateinBook's raw result rather than
        ''' the Id.
        ''' </summary>
        Public Function Update3(ByVal Doc As CLS_DoctoRelacionado) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Doc
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NUM_DOC, .Id, multiBOOKS_HEADER_FIELDS.NUM_DOC_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.IdDocumento, .IdDocumento, multiBOOKS_HEADER_FIELDS.IdDocumento_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Serie, .Serie, multiBOOKS_HEADER_FIELDS.Serie_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Folio, .Folio, multiBOOKS_HEADER_FIELDS.Folio_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.MonedaDR, .MonedaDR, multiBOOKS_HEADER_FIELDS.MonedaDR_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoCambioDR, .TipoCambioDR, multiBOOKS_HEADER_FIELDS.TipoCambioDR_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.MetodoDePagoDR, .MetodoDePagoDR, multiBOOKS_HEADER_FIELDS.MetodoDePagoDR_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NumParcialidad, .NumParcialidad, multiBOOKS_HEADER_FIELDS.NumParcialidad_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ImpSaldoAnt, .ImpSaldoAnt, multiBOOKS_HEADER_FIELDS.ImpSaldoAnt_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ImpPagado, .ImpPagado, multiBOOKS_HEADER_FIELDS.ImpPagado_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ImpSaldoInsoluto, .ImpSaldoInsoluto, multiBOOKS_HEADER_FIELDS.ImpSaldoInsoluto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.PropinaAnt, .PropinaAnt, multiBOOKS_HEADER_FIELDS.PropinaAnt_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.PropinaPagada, .PropinaPagada, multiBOOKS_HEADER_FIELDS.PropinaPagada_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.PropinaInsoluto, .PropinaInsoluto, multiBOOKS_HEADER_FIELDS.PropinaInsoluto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.GranTotal, .GranTotal, multiBOOKS_HEADER_FIELDS.GranTotal_FIELDTYPE))
                End With
                Return Functions.UpdateinBook(m_BookName3, fv, Nothing, Doc.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts a tax summary under a payment; its retentions and transfers are read back by
        ''' OperacionId equal to this row's NUM_DOC, so Insert5 and Insert6 must be given that
        ''' value.
        ''' </summary>
        Public Function Insert4(ByVal Impuestos As CLS_Impuestos) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Impuestos
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TotalImpuestosRetenidos, .TotalImpuestosRetenidos, multiBOOKS_HEADER_FIELDS.TotalImpuestosRetenidos_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TotalImpuestosTrasladados, .TotalImpuestosTrasladados, multiBOOKS_HEADER_FIELDS.TotalImpuestosTrasladados_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.OperacionId, .OperacionId, multiBOOKS_HEADER_FIELDS.OperacionId_FIELDTYPE))
                End With
                'Hacemos la inserción.
                Return Functions.InsertinBook(m_BookName4, fv, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Changes only the two totals and keeps the parent link; returns UpdateinBook's result
        ''' unchanged.
        ''' </summary>
        Public Function Update4(ByVal Impuestos As CLS_Impuestos) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Impuestos
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NUM_DOC, .Id, multiBOOKS_HEADER_FIELDS.NUM_DOC_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TotalImpuestosRetenidos, .TotalImpuestosRetenidos, multiBOOKS_HEADER_FIELDS.TotalImpuestosRetenidos_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TotalImpuestosTrasladados, .TotalImpuestosTrasladados, multiBOOKS_HEADER_FIELDS.TotalImpuestosTrasladados_FIELDTYPE))
                End With
                Return Functions.UpdateinBook(m_BookName4, fv, Nothing, Impuestos.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts a retention; OperacionId must be the NUM_DOC of its tax-summary row for
        ''' GetComplementoByOperationId5 to find it.
        ''' </summary>
        Public Function Insert5(ByVal Retencion As CLS_Retencion) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Retencion
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Impuesto, .Impuesto, multiBOOKS_HEADER_FIELDS.Impuesto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Importe, .Importe, multiBOOKS_HEADER_FIELDS.Importe_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.OperacionId, .OperacionId, multiBOOKS_HEADER_FIELDS.OperacionId_FIELDTYPE))
                End With
                'Hacemos la inserción.
                Return Functions.InsertinBook(m_BookName5, fv, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Changes tax and amount only, keeping the parent link; returns UpdateinBook's result.
        ''' </summary>
        Public Function Update5(ByVal Retencion As CLS_Retencion) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Retencion
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NUM_DOC, .Id, multiBOOKS_HEADER_FIELDS.NUM_DOC_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Impuesto, .Impuesto, multiBOOKS_HEADER_FIELDS.Impuesto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Importe, .Importe, multiBOOKS_HEADER_FIELDS.Importe_FIELDTYPE))
                End With
                Return Functions.UpdateinBook(m_BookName5, fv, Nothing, Retencion.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Inserts a transfer; as with retentions, OperacionId must hold the tax-summary NUM_DOC.
        ''' </summary>
        Public Function Insert6(ByVal Traslado As CLS_Traslado) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Traslado
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Impuesto, .Impuesto, multiBOOKS_HEADER_FIELDS.Impuesto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoFactor, .TipoFactor, multiBOOKS_HEADER_FIELDS.TipoFactor_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TasaOCuota, .TasaOCuota, multiBOOKS_HEADER_FIELDS.TasaOCuota_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Importe, .Importe, multiBOOKS_HEADER_FIELDS.Importe_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.OperacionId, .OperacionId, multiBOOKS_HEADER_FIELDS.OperacionId_FIELDTYPE))
                End With
                'Hacemos la inserción.
                Return Functions.InsertinBook(m_BookName6, fv, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Changes the four data fields only, keeping the parent link; returns UpdateinBook's
        ''' result.
        ''' </summary>
        Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Traslado
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NUM_DOC, .Id, multiBOOKS_HEADER_FIELDS.NUM_DOC_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Impuesto, .Impuesto, multiBOOKS_HEADER_FIELDS.Impuesto_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoFactor, .TipoFactor, multiBOOKS_HEADER_FIELDS.TipoFactor_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TasaOCuota, .TasaOCuota, multiBOOKS_HEADER_FIELDS.TasaOCuota_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Importe, .Importe, multiBOOKS_HEADER_FIELDS.Importe_FIELDTYPE))
                End With
                Return Functions.UpdateinBook(m_BookName6, fv, Nothing, Traslado.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Rewrites the exchange rate, operation number, bank accounts and payment-chain fields of
        ''' payment PagoId, leaving date, form, currency, amount and account untouched. PagoId, not
        ''' Pago.Id, selects the row, and the return is PagoId on success, else 0.
        ''' </summary>
        Public Function UpdatePago(ByVal PagoId As Integer, ByVal Pago As CLS_Pago) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Pago
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoCambioP, .TipoCambioP, multiBOOKS_HEADER_FIELDS.TipoCambioP_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NumOperacion, .NumOperacion, multiBOOKS_HEADER_FIELDS.NumOperacion_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.RfcEmisorCtaOrd, .RfcEmisorCtaOrd, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NomBancoOrdExt, .NomBancoOrdExt, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CtaOrdenante, .CtaOrdenante, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.RfcEmisorCtaBen, .RfcEmisorCtaBen, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CtaBeneficiario, .CtaBeneficiario, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoCadPago, .TipoCadPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CertPago, .CertPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CadPago, .CadPago, multiBOOKS_HEADER_FIELDS.cadena))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.SelloPago, .SelloPago, multiBOOKS_HEADER_FIELDS.cadena))
                End With
                Dim id_RecepcionPagos As Integer = Functions.UpdateinBook(m_BookName2, fv, Nothing, PagoId, ConnectionString)
                Return IIf(id_RecepcionPagos > 0, PagoId, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Touches only TipoCambioDR and NumParcialidad of document DocId; returns UpdateinBook's
        ''' result.
        ''' </summary>
        Public Function UpdateParcialidadDoc(ByVal DocId As Integer, ByVal Doc As CLS_DoctoRelacionado) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                With Doc
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.TipoCambioDR, .TipoCambioDR, multiBOOKS_HEADER_FIELDS.TipoCambioDR_FIELDTYPE))
                    fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.NumParcialidad, .NumParcialidad, multiBOOKS_HEADER_FIELDS.NumParcialidad_FIELDTYPE))
                End With
                Return Functions.UpdateinBook(m_BookName3, fv, Nothing, DocId, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Sets only CuentaPago and returns UpdateinBook's own result when positive, not PagoId,
        ''' and 0 otherwise; for example a result of -1 becomes 0.
        ''' </summary>
        Public Function UpdatePagoCuenta(ByVal PagoId As Integer, ByVal CuentaPago As String) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.CuentaPago, CuentaPago, multiBOOKS_HEADER_FIELDS.cadena))
                Dim result As Integer = Functions.UpdateinBook(m_BookName2, fv, Nothing, PagoId, ConnectionString)
                Return IIf(result > 0, result, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Marks the payment as generated (IsGenerated = 1) and stores the voucher it went into
        ''' plus its parent OperacionId, passing the voucher ids with the cadena type code. Returns
        ''' UpdateinBook's result when positive, else 0.
        ''' </summary>
        Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal OperacionId As Integer) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.OperacionId, OperacionId, multiBOOKS_HEADER_FIELDS.OperacionId_FIELDTYPE))
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.IsGenerated, 1, multiBOOKS_HEADER_FIELDS.IsGenerated_FIELDTYPE))
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ComprobanteId, ComprobanteId, multiBOOKS_HEADER_FIELDS.cadena))
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ComprobanteBookId, ComprobanteBookId, multiBOOKS_HEADER_FIELDS.cadena))
                Dim result As Integer = Functions.UpdateinBook(m_BookName2, fv, Nothing, PagoId, ConnectionString)
                Return IIf(result > 0, result, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same link update, but IsGenerated comes from the Pago instead of being forced to 1 and
        ''' Monto is rewritten too; Pago.Id selects the row.
        ''' </summary>
        Public Function UpdatePagoGen(ByVal Pago As CLS_Pago, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal OperacionId As Integer) As Integer
            Try
                Dim fv As New List(Of CLS_FieldValues)
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.OperacionId, OperacionId, multiBOOKS_HEADER_FIELDS.OperacionId_FIELDTYPE))
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.IsGenerated, Pago.IsGenerated, multiBOOKS_HEADER_FIELDS.IsGenerated_FIELDTYPE))
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ComprobanteId, ComprobanteId, multiBOOKS_HEADER_FIELDS.cadena))
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.ComprobanteBookId, ComprobanteBookId, multiBOOKS_HEADER_FIELDS.cadena))
                fv.Add(New CLS_FieldValues(multiBOOKS_HEADER_FIELDS.Monto, Pago.Monto, multiBOOKS_HEADER_FIELDS.cadena))
                Dim result As Integer = Functions.UpdateinBook(m_BookName2, fv, Nothing, Pago.Id, ConnectionString)
                Return IIf(result > 0, result, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Reads the fixed table PagoEncabezado through the ConnString argument rather than this
        ''' object's ConnectionString. Returns False when a row with this NoDeControl is processed
        ''' (FacturakProcesado = 1) without error (FacturakError = 0), and True otherwise, including
        ''' when no row exists; NoDeControl is ByRef but not changed.
        ''' </summary>
        Public Function VerificaPago(ByRef NoDeControl As String, Optional ConnString As String = "") As Boolean
            Try
                Dim resp As Boolean = True
                Dim tbl As String = "PagoEncabezado"
                Dim q As String = String.Format("Select * From {0} Where FacturakProcesado = 1 And FacturakError = 0 And NoDeControl = '{1}'", tbl, Replace(NoDeControl, "'", "''"))
                Dim dt As DataTable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(q, ConnString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    resp = False
                End If
                Return resp
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Translates a key into its CuentaContable through the RecepcionPagosCuenta book; returns
        ''' "" when the book is unknown, the key is absent or the value is NULL, and leaves the
        ''' ByRef argument unchanged.
        ''' </summary>
        Public Function VerificaCtaContable(ByRef CuentaPagoDefault As String) As String
            Dim Result As String = ""
            Try
                Dim cls As New CLS_MAESTRA With {
                     .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagosCuenta As String = cls.GetHeaderTableName("RecepcionPagosCuenta")
                If Not String.IsNullOrEmpty(tblRecepcionPagosCuenta) Then
                    Dim q As String = String.Format("Select CuentaContable From {0} Where Clave = '{1}'", tblRecepcionPagosCuenta, Replace(CuentaPagoDefault, "'", "''"))
                    Dim dt As DataTable = ExecuteDatatable(q, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Result = IIf(IsDBNull(dt.Rows(0).Item("CuentaContable")), "", dt.Rows(0).Item("CuentaContable"))
                    End If
                End If

                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Runs usp_RPT_VALIDANET_PAGOSRECIBIDAS with UUIDs appended verbatim to the exec text, so
        ''' the caller must pass it already written as a T-SQL string literal. The empty literal ''
        ''' is widened to '''''', a literal whose value is two quote characters.
        ''' </summary>
        Public Function GetComprobantesByUUIDs(ByVal UUIDs As String) As DataTable
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim params As New Hashtable
                If UUIDs = "''" Then
                    UUIDs = "''''''"
                End If
                params.Add("@UUID", UUIDs)

                Dim Q As String = String.Format("exec usp_RPT_VALIDANET_PAGOSRECIBIDAS {0}", UUIDs)

                Dim dt As DataTable = ExecuteDatatable(Q, Nothing, Nothing)

                Return dt

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function QueryRepPagosRecibidos() As String
            Dim resp As String = Nothing
            Try
                Dim Query As String = String.Empty
                Dim sql As New Text.StringBuilder
                Dim cls As New CLS_MAESTRA With {
                        .ConnectionString = ConnectionString
                    }
                Dim tblPagoMaestro As String = cls.GetHeaderTableName(m_BookName2)
                Dim tblDoctoRel As String = cls.GetHeaderTableName(m_BookName3)
                Dim tblPolizaFactura As String = cls.GetHeaderTableName("eFact_SRECPAG09")
                With sql
                    .AppendLine("Declare @QUERY NVARCHAR(MAX)")
                    .AppendLine("Declare @IDDOCUMENTO NVARCHAR(50)")
                    .AppendLine("Declare @UUID_P NVARCHAR(50)")
                    .AppendLine("Declare @FECHAPAGO DATETIME")
                    .AppendLine("Declare @IMPPAGADO DECIMAL")
                    .AppendLine("Declare @FOLIOSERIES NVARCHAR(50)")
                    .AppendLine("Declare @FOLIONUMBER NVARCHAR(50)")
                    .AppendLine("Declare @ISCANCELLED BIT")
                    .AppendLine("Set @QUERY =''")
                    .AppendLine("Set @IDDOCUMENTO =''")
                    .AppendLine("Set @UUID_P =''")
                    .AppendLine("Set @FECHAPAGO =''")
                    .AppendLine("Set @IMPPAGADO =0")
                    .AppendLine("Set @FOLIOSERIES =''")
                    .AppendLine("Set @FOLIONUMBER =''")
                    .AppendLine("Set @ISCANCELLED =0")
                    ' Three temp tables carry the work: #DOCREL holds payment and document pairs,
                    ' #TEMP the voucher headers, and #CONCENTRADO the joined result that the
                    ' script selects at the end.
                    .AppendLine("CREATE TABLE #TEMP (BOOKID INT, NUM_DOC INT, UUID NVARCHAR(50), INVOICEDATE DATETIME, FOLIOSERIES NVARCHAR(100), FOLIONUMBER NVARCHAR(100), ISCANCELLED BIT)")
                    .AppendLine("CREATE TABLE #CONCENTRADO (UUID NVARCHAR(50),PUUID NVARCHAR(50),PFECHA DATETIME, PIMPORTE Decimal,FOLIOSERIES NVARCHAR(50),FOLIONUMBER NVARCHAR(50),ISCANCELLED BIT,PBOOKID INT,PID INT)")
                    .AppendLine("CREATE TABLE  #DOCREL (IdDocumento NVARCHAR(100),FHA_ALTA DATETIME, ComprobanteId INT, ComprobanteBookId INT,ImpPagado FLOAT,FechaPago  DATETIME)")
                    ' Dynamic SQL is needed because @UUID is pasted into the IN list as text; only
                    ' live payments with a related-document row for one of the UUIDs are kept, and
                    ' missing voucher ids become 0.
                    .AppendLine("Set @QUERY='INSERT INTO #DOCREL SELECT B.IDDOCUMENTO,A.FHA_ALTA, ISNULL(A.COMPROBANTEID, 0) AS COMPROBANTEID, ")
                    .AppendLine("ISNULL(A.COMPROBANTEBOOKID, 0) AS COMPROBANTEBOOKID, CAST(B.IMPPAGADO AS FLOAT) AS IMPPAGADO,A.FECHAPAGO ")
                    .AppendLine($"FROM {tblPagoMaestro} A LEFT JOIN {tblDoctoRel} B On A.NUM_DOC = B.OPERACIONID WHERE B.IDDOCUMENTO In ('+@UUID+') AND A.NUM_DOC > 0'")
                    .AppendLine("EXECUTE SP_EXECUTESQL @QUERY")
                    .AppendLine("IF ((SELECT COUNT(*) FROM #DOCREL)>0) BEGIN ")
                    .AppendLine("Declare @COMPROBANTEBOOKID INT")
                    .AppendLine("Declare @COMPROBANTEID INT")
                    .AppendLine("set @COMPROBANTEBOOKID=0")
                    .AppendLine("Set @COMPROBANTEID =0")
                    .AppendLine("/*CURSOR PARA OBTENER PAGOS*/")
                    ' First cursor: one pass per distinct voucher book, because each book's
                    ' headers live in their own DBENC table whose name has to be built at run
                    ' time.
                    .AppendLine("Declare #COMP_BOOKID CURSOR LOCAL")
                    .AppendLine(vbTab & "For SELECT DISTINCT COMPROBANTEBOOKID FROM #DOCREL")
                    .AppendLine(vbTab & "OPEN #COMP_BOOKID")
                    .AppendLine(vbTab & "FETCH #COMP_BOOKID INTO @COMPROBANTEBOOKID")
                    .AppendLine(vbTab & "While @@FETCH_STATUS=0")
                    .AppendLine(vbTab & "BEGIN")
                    .AppendLine(vbTab & vbTab & "IF ((SELECT COUNT(*) FROM #DOCREL WHERE COMPROBANTEBOOKID=@COMPROBANTEBOOKID)>0) BEGIN ")
                    .AppendLine(vbTab & vbTab & vbTab & "SET @QUERY='INSERT INTO #TEMP SELECT '+ CAST(@COMPROBANTEBOOKID AS NVARCHAR(50))+' AS BOOKID, C.NUM_DOC, C.UUID, C.INVOICEDATE, C.FOLIOSERIES, C.FOLIONUMBER, C.ISCANCELLED ")
                    ' Only headers whose NUM_DOC appears as a ComprobanteId of this book in
                    ' #DOCREL are copied into #TEMP.
                    .AppendLine(vbTab & vbTab & $"FROM DBENC'+CAST(@COMPROBANTEBOOKID AS NVARCHAR(50))+' C LEFT OUTER JOIN {tblPolizaFactura} OP ON C.FOLIONUMBER = OP.FOLIONUMBER AND C.FOLIOSERIES= OP.FOLIOSERIE WHERE C.NUM_DOC IN (SELECT COMPROBANTEID FROM #DOCREL WHERE COMPROBANTEBOOKID='+CAST(@COMPROBANTEBOOKID AS NVARCHAR(50))+')'")
                    .AppendLine(vbTab & vbTab & "    EXECUTE SP_EXECUTESQL @QUERY")
                    .AppendLine(vbTab & vbTab & "END")
                    .AppendLine(vbTab & "FETCH #COMP_BOOKID INTO @COMPROBANTEBOOKID")
                    .AppendLine(vbTab & "END")
                    .AppendLine(vbTab & "CLOSE #COMP_BOOKID")
                    .AppendLine(vbTab & "DEALLOCATE #COMP_BOOKID")
                    .AppendLine(vbTab & "/*CURSOR PARA  RELACIONAR PAGOS CON FACTURAS*/")
                    ' Second cursor: pairs each #DOCREL row with its header in #TEMP by book and
                    ' NUM_DOC; a pair whose header is not in #TEMP produces no output row.
                    .AppendLine("DECLARE #COMP_REL CURSOR LOCAL")
                    .AppendLine(vbTab & vbTab & "FOR SELECT COMPROBANTEBOOKID,COMPROBANTEID,IDDOCUMENTO,ISNULL(IMPPAGADO,0),FECHAPAGO FROM #DOCREL")
                    .AppendLine("OPEN #COMP_REL")
                    .AppendLine("FETCH #COMP_REL INTO @COMPROBANTEBOOKID,@COMPROBANTEID,@IDDOCUMENTO,@IMPPAGADO,@FECHAPAGO")
                    .AppendLine("WHILE @@FETCH_STATUS=0")
                    .AppendLine("BEGIN")
                    .AppendLine(vbTab & "IF ((SELECT COUNT(*) FROM #TEMP WHERE BOOKID=@COMPROBANTEBOOKID And NUM_DOC=@COMPROBANTEID)>0) BEGIN ")
                    ' Voucher fields are copied into variables with NULLs replaced by '' or 0; the
                    ' IF above ensures this SELECT finds a row, so no values carry over from the
                    ' previous pair.
                    .AppendLine(vbTab & vbTab & "SELECT @UUID_P=ISNULL(UUID,''),@FOLIOSERIES=ISNULL(FOLIOSERIES,''),@FOLIONUMBER=ISNULL(FOLIONUMBER,''),@ISCANCELLED=ISNULL(ISCANCELLED,0) FROM #TEMP WHERE BOOKID=@COMPROBANTEBOOKID AND NUM_DOC=@COMPROBANTEID" & vbTab)
                    .AppendLine(vbTab & vbTab & "INSERT INTO #CONCENTRADO (UUID,PUUID ,PFECHA, PIMPORTE ,FOLIOSERIES ,FOLIONUMBER,ISCANCELLED ,PBOOKID ,PID )")
                    .AppendLine(vbTab & vbTab & "VALUES (@IDDOCUMENTO,@UUID_P,@FECHAPAGO,@IMPPAGADO,@FOLIOSERIES,@FOLIONUMBER,@ISCANCELLED,@COMPROBANTEBOOKID,@COMPROBANTEID)")
                    .AppendLine(" END")
                    .AppendLine(" FETCH #COMP_REL INTO @COMPROBANTEBOOKID,@COMPROBANTEID,@IDDOCUMENTO,@IMPPAGADO,@FECHAPAGO")
                    .AppendLine("END")
                    .AppendLine("CLOSE #COMP_REL")
                    .AppendLine("DEALLOCATE #COMP_REL")
                    .AppendLine("END")
                    ' The result set is selected before the temp tables are dropped; when #DOCREL
                    ' was empty, #CONCENTRADO comes back with no rows.
                    .AppendLine("SELECT * FROM  #CONCENTRADO")
                    .AppendLine("DROP TABLE #DOCREL")
                    .AppendLine("DROP TABLE #TEMP")
                    .AppendLine("DROP TABLE #CONCENTRADO")
                End With
                resp = sql.ToString
            Catch ex As Exception
                Throw ex
            End Try
            Return resp
        End Function

        ''' <summary>
        ''' Lists the payment vouchers of each book that holds payments dated within the range, read
        ''' from that book's DBENC table, with Valido set to 1 and the book id appended.
        ''' </summary>
        Public Function GetComprobantesPagoByFechas(ByVal FHAINI As Date, ByVal FHAFIN As Date) As DataTable
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblPagoMaestro As String = cls.GetHeaderTableName(BookName2)
                Dim tblfolios As String = cls.GetHeaderTableName("efact_Folios")

                Dim Q As New Text.StringBuilder
                With Q
                    .AppendLine("DECLARE @OPERTYPE NVARCHAR(50)")
                    .AppendLine("DECLARE @BOOKOPERTYPE NVARCHAR(50)")
                    .AppendLine("DECLARE @queryOT NVARCHAR(1000)")
                    .AppendLine("DECLARE @BookIdPago INT")
                    .AppendLine("DECLARE @QUERY NVARCHAR(MAX)")
                    .AppendLine("DECLARE @BookIdRec int")
                    .AppendLine("CREATE TABLE #PAGO (NUM_DOC INT,FolioSeries NVARCHAR(50),FolioNumber NVARCHAR(50),CertificateSerialNumber NVARCHAR(200),InvoiceDate DATETIME,FechaTimbrado DATETIME ,OperationBookId INT,OperationId INT ,ReceptorRFC NVARCHAR(50),ReceptorName NVARCHAR(4000),UUID NVARCHAR(100), Valido BIT,BookId int)")

                    ' Both block ids are found by description in DBCONF_BLOQ: the operation-type
                    ' book and the received-CFD book, which the cursor below excludes.
                    .AppendLine("SELECT @BOOKOPERTYPE = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_OperType'")
                    .AppendLine("SELECT @BookIdRec = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_ReceivedCFD'")
                    ' The operation type described as PAGOS is fetched with dynamic SQL and an
                    ' output parameter, because the type book's table name is only known at run
                    ' time.
                    .AppendLine(String.Format("SET @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from dbENC' + @BOOKOPERTYPE + ' WHERE TypeDescription = ''PAGOS'')' ", tblfolios))
                    .AppendLine("EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output")
                    .AppendLine("SET @BookIdPago=0")
                    .AppendLine("DECLARE #SeriesPagos CURSOR LOCAL  ")
                    ' Dates are formatted as yyyy-MM-dd and both FechaPago and the bounds are
                    ' truncated to midnight, so the whole end day is included; only payments with
                    ' both a voucher id and a book id count.
                    .AppendLine(String.Format("FOR SELECT distinct COMPROBANTEBOOKID FROM {0} WHERE ComprobanteBookId <> @BookIdRec and dateadd(dd, datediff(dd, 0, FechaPago), 0) BETWEEN dateadd(dd, datediff(dd, 0,'{1}'), 0) and dateadd(dd, datediff(dd, 0, '{2}'), 0) AND COMPROBANTEID IS NOT NULL AND COMPROBANTEBOOKID IS NOT NULL", tblPagoMaestro, FHAINI.ToString("yyyy-MM-dd"), FHAFIN.ToString("yyyy-MM-dd")))
                    .AppendLine("OPEN #SeriesPagos ")
                    .AppendLine("FETCH #SeriesPagos INTO @BookIdPago")
                    .AppendLine("WHILE @@FETCH_STATUS=0  ")
                    .AppendLine("BEGIN")
                    ' The range selects which books are read, not which rows: within each book
                    ' every live, uncancelled header with the PAGOS operation type and a non-empty
                    ' UUID is inserted.
                    .AppendLine("     SET @QUERY=N'INSERT INTO #PAGO SELECT NUM_DOC,FolioSeries,FolioNumber,CertificateSerialNumber,FHA_ALTA,FechaTimbrado,OperationBookId,OperationId,ReceptorRFC, ReceptorName,UUID,cast((1)as bit) as Valido, '+ CAST(@BookIdPago AS NVARCHAR(10)) +'  FROM DBENC'+ CAST(@BookIdPago AS NVARCHAR(10)) + ' WHERE  OperationType='+ @OPERTYPE + ' and num_doc>0 and IsCancelled =0 and isnull(UUID,'''')<>''''' ")
                    .AppendLine("     EXECUTE SP_EXECUTESQL @QUERY")
                    .AppendLine("     FETCH #SeriesPagos INTO @BookIdPago")
                    .AppendLine("END")
                    .AppendLine("CLOSE #SeriesPagos")
                    .AppendLine("DEALLOCATE #SeriesPagos  ")
                    .AppendLine("SELECT * from #PAGO")
                    .AppendLine("DROP TABLE #PAGO")
                End With


                Dim dt As DataTable = ExecuteDatatable(Q.ToString, Nothing, Nothing)

                Return dt

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the NUM_DOC of a live payment issued in the given voucher, or 0 when there is
        ''' none; with several, top 1 leaves the choice to the database.
        ''' </summary>
        Public Function GetComplementoByNumDocP(ByVal NumDoc As Integer, ByVal BookId As Integer) As Integer
            Try
                Dim cfd As Integer = 0
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagos As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblRecepcionPagos) Then
                    Dim query As String = String.Format("select top 1 * from {0} where ComprobanteId= {1} and ComprobanteBookId={2} and (NUM_DOC>0);", tblRecepcionPagos, NumDoc, BookId)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        cfd = dt.Rows(0)("Num_doc")
                    End If
                End If
                Return cfd
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Overload keyed by voucher book and id; it has no num_doc &gt; 0 filter, so payments with
        ''' negated NUM_DOC are returned too.
        ''' </summary>
        Public Function GetComplementoByNumDocmMulti(ByVal NumDoc As Integer, ByVal BookId As Integer) As List(Of CLS_Pago)
            Dim result As New List(Of CLS_Pago)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagosPago As String = cls.GetHeaderTableName(m_BookName2)
                If Not String.IsNullOrEmpty(tblRecepcionPagosPago) Then
                    Dim query As String = String.Format("select * from {0} where ComprobanteBookId={1} and ComprobanteId = {2};", tblRecepcionPagosPago, BookId, NumDoc)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            result.Add(GetEntityObject2(dr))
                        Next
                    End If
                End If
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetStoredProcedurePagAntZalrevik(ByVal Anio As String, ByVal Mes As String, ByVal RFCEMISOR As String) As DataTable
            Try
                If Not SoloDigitos(Anio) OrElse Not SoloDigitos(Mes) Then Throw New ArgumentException("Año o mes no válido")
                ' Example: a 12-character RFC takes this branch, while a 10-character one falls
                ' through to the emitted report.
                If RFCEMISOR.Length > 10 Then
                    MessageBox.Show("Exportando pagos Recibidos")
                    Dim dt As DataTable
                    dt = Nothing
                    Dim q As String = Facturak.My.Resources.SP_RPT_PAGOSRECIBIDOSEXCEL_ZALREVIK.ToString
                    Dim cls As New CLS_MAESTRA With {
                        .ConnectionString = ConnectionString
                    }
                    ' Both substitutions are plain text, so the digits land in the script exactly
                    ' as given; for example Mes "3" replaces every @MES with 3.
                    q = q.Replace("@AN_ACT", Anio)
                    q = q.Replace("@MES", Mes)
                    dt = SqlHelper.ExecuteDatatable(q, ConnectionString)

                    Return dt
                End If

                ' Reached for an RFCEMISOR of 10 characters or fewer, including the empty string.
                MessageBox.Show("Exportando pagos Emitidos")
                Dim dt2 As DataTable
                dt2 = Nothing
                Dim q2 As String = Facturak.My.Resources.SP_RPT_PAGOSEMITIDOSEXCEL_ZALREVIK.ToString
                q2 = q2.Replace("@AN_ACT", Anio)
                q2 = q2.Replace("@MES", Mes)
                dt2 = SqlHelper.ExecuteDatatable(q2, ConnectionString)

                Return dt2
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Lists voucher headers not yet generated (IsGenerated = 0) across every active folio
        ''' series of the PAGOS operation type, each joined with its payment rows. A header with
        ''' several payments appears once per payment, one with none appears once with NULL payment
        ''' columns, and Nothing is returned rather than an empty table when no row is found.
        ''' </summary>
        Public Function GetPrepagosXEmitir() As DataTable
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagosPago As String = cls.GetHeaderTableName(BookName2)
                Dim tblfolios As String = cls.GetHeaderTableName("efact_Folios")
                Dim Q As String = String.Empty
                Q &= "DECLARE @BOOKNAME AS NVARCHAR(50)" & vbCrLf
                Q &= "DECLARE @OPERTYPE NVARCHAR(50)" & vbCrLf
                Q &= "DECLARE @queryOT NVARCHAR(2000)" & vbCrLf
                Q &= "DECLARE @BookIdPago INT" & vbCrLf
                Q &= "DECLARE @Seriepago nvarchar(20)" & vbCrLf
                Q &= "DECLARE @QUERY AS NVARCHAR(MAX)" & vbCrLf
                Q &= "SET @BookIdPago=0" & vbCrLf
                Q &= "Set @Seriepago=''" & vbCrLf
                Q &= "SET @QUERY=''" & vbCrLf
                Q &= "CREATE TABLE #PREPAGOS(Num_Doc INT,FolioSeries NVARCHAR(50), Fecha DATETIME,RFC NVARCHAR(50),RazonSocial NVARCHAR(1000),CuentaPago NVARCHAR(50),FormaDePagoP NVARCHAR(10),MonedaP NVARCHAR(10),TipoDeCambioP FLOAT,Monto FLOAT,NoControl nvarchar(50))" & vbCrLf
                ' Here the operation-type table comes from dbMaestra.tab_enc of the active
                ' eFact_OperType block rather than from the DBENC naming used in
                ' GetComprobantesPagoByFechas.
                Q &= "SELECT @BOOKNAME=tab_enc FROM dbMaestra m inner join dbconf_bloq b ON m.cve_bloq = b.cve_bloq WHERE b.estatus = 'A' and b.des_bloq = 'eFact_OperType'" & vbCrLf
                Q &= String.Format("SET @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from ' + @BOOKNAME + ' WHERE TypeDescription = ''PAGOS'')' ", tblfolios) & vbCrLf
                Q &= "EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output" & vbCrLf
                Q &= "DECLARE #SeriesPagos CURSOR LOCAL " & vbCrLf
                ' Each active, live folio of that type supplies a book whose DBENC table is
                ' scanned; the series is fetched alongside the book id.
                Q &= String.Format("FOR SELECT  F.BookId,F.Series FROM {0} F   where F.active=1 and F.num_doc>0 and F.operationType=@OPERTYPE", tblfolios) & vbCrLf
                Q &= "OPEN #SeriesPagos " & vbCrLf
                Q &= "FETCH #SeriesPagos INTO @BookIdPago,@Seriepago" & vbCrLf
                Q &= "WHILE @@FETCH_STATUS=0" & vbCrLf
                Q &= "BEGIN  " & vbCrLf
                ' Payments attach to the header through ComprobanteBookId = P.CVE_BLOQ and
                ' ComprobanteId = P.NUM_DOC, and a NULL TipoCambioP is reported as 1.
                Q &= String.Format("    SET @QUERY = N'INSERT INTO #PREPAGOS SELECT P.NUM_DOC,P.FolioSerie,P.InvoiceDate,P.RFC,P.RazonSocial,PP.CuentaPago,PP.FormaDePagoP,PP.MonedaP,ISNULL(PP.TipoCambioP,1),PP.Monto,P.NoControl from DBENC'+CAST(@BookIdPago AS NVARCHAR(10)) +' P left outer join {0} PP on PP.ComprobanteBookId=P.CVE_BLOQ and PP.ComprobanteId= P.NUM_DOC", tblRecepcionPagosPago) & vbCrLf
                Q &= "                 WHERE P.IsGenerated=0 AND P.num_doc>0' " & vbCrLf
                Q &= "    EXECUTE SP_EXECUTESQL @QUERY" & vbCrLf
                Q &= "    FETCH #SeriesPagos INTO @BookIdPago,@Seriepago " & vbCrLf
                Q &= "END" & vbCrLf
                Q &= "CLOSE #SeriesPagos " & vbCrLf
                Q &= "DEALLOCATE #SeriesPagos" & vbCrLf
                Q &= "SELECT * from #PREPAGOS" & vbCrLf
                Q &= "DROP TABLE #PREPAGOS " & vbCrLf
                Dim dt As DataTable = ExecuteDatatable(Q.ToString, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt
                End If
                Return Nothing

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Suppresses all live payments issued in one voucher and then their related documents;
        ''' returns 1 when at least one payment was found, 0 otherwise.
        ''' </summary>
        Public Function DeletePagosPagoPrepago(ByVal BookId As Integer, ByVal OperacionId As Integer) As Integer
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagos As String = cls.GetHeaderTableName(m_BookName2)
                Dim InList As String = String.Empty
                If Not String.IsNullOrEmpty(tblRecepcionPagos) Then
                    Dim query As String = String.Format("Select num_doc From {0} where ComprobanteBookId={1} and ComprobanteId={2} and num_doc>0", tblRecepcionPagos, BookId, OperacionId)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            ' Ids are collected before the update, while they are still positive,
                            ' because related documents keep the positive payment id in
                            ' OperacionID. Example: payments 12 and 15 build "12,15," and the
                            ' trailing comma is cut to "12,15".
                            InList &= String.Format("{0},", dr("num_doc"))
                        Next
                        InList = Mid(InList, 1, InList.Length - 1)
                        ' Uses the same filter as the select above, so the rows negated are the
                        ' payments just listed.
                        query = String.Format("update {0} set num_doc=(num_doc*(-1)) where ComprobanteBookId={1} and ComprobanteId={2} and num_doc>0", tblRecepcionPagos, BookId, OperacionId)
                        ExecuteNonQuery(query, Nothing, Nothing)
                        DeleteDocrelPrepagos(InList)
                        Return 1
                    End If
                End If
                Return 0
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Negates the live related documents of the listed payments; ListaPagosPago must be a
        ''' non-empty comma-separated list of integers because it is pasted into IN (...). When the
        ''' book table is unknown no Return is reached and the Integer default 0 comes back;
        ''' otherwise ExecuteNonQuery's value is returned.
        ''' </summary>
        Public Function DeleteDocrelPrepagos(ByVal ListaPagosPago As String) As Integer
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagospago As String = cls.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(tblRecepcionPagospago) Then
                    Dim query As String = String.Format("update {0} set num_doc=(num_doc*(-1)) where OperacionID in ({1}) and num_doc>0", tblRecepcionPagospago, ListaPagosPago)
                    Return ExecuteNonQuery(query, Nothing, Nothing)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the live payments issued in the given voucher, fully mapped, or an empty list
        ''' when there are none.
        ''' </summary>
        Public Function GetComplementoByPrepago(ByVal BookId As Integer, ByVal OperacionId As Integer) As List(Of CLS_Pago)
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim cfd As New CLS_Pago
                Dim tblRecepcionPagospago As String = cls.GetHeaderTableName(m_BookName2)
                Dim Result As New List(Of CLS_Pago)
                If Not String.IsNullOrEmpty(tblRecepcionPagospago) Then
                    Dim query As String = String.Format("select * from {0} where ComprobanteBookId={1} and ComprobanteId={2} and num_doc>0;", tblRecepcionPagospago, BookId, OperacionId)
                    Dim dt As DataTable = ExecuteDatatable(query, Nothing, Nothing)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            cfd = GetEntityObject2(dr)
                            Result.Add(cfd)
                        Next
                    End If
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Relinks a live payment to a voucher with a direct UPDATE, where integer arguments need
        ''' no quoting. Returns True whenever the statement runs, even if no row matched, and False
        ''' on any exception, which is not rethrown.
        ''' </summary>
        Public Function UpdateComprobanteBookIdAndComprobanteId(ByVal ID As Integer, ByVal BookId As Integer, ByVal ComprobanteId As Integer) As Boolean
            Try
                Dim cls As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim tblRecepcionPagospago As String = cls.GetHeaderTableName(m_BookName2)
                Dim q As String = String.Format("update {0} set ComprobanteBookId={1} , ComprobanteId={2} where num_doc>0 and Num_doc={3}", tblRecepcionPagospago, BookId, ComprobanteId, ID)
                ExecuteNonQuery(q, Nothing, Nothing)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

#End Region

    End Class

End Namespace
