' Reads payment-complement records from several related tables and turns their rows into entity
' objects. Each record kind has a book name, and before every query a CLS_MAESTRA instance turns
' that book name into the physical table name; an empty table name makes the method return its
' empty default without querying. Loading a header walks a tree: the header row, then its pagos
' whose OperacionId equals the header NUM_DOC, then for each pago its related documents and taxes,
' linked the same way. The other methods are flat lookups by UUID, RFC or ids, plus one that joins
' pagos to related documents and then reads each invoice's UUID from a per-book table. Every query
' here keeps only rows with num_doc greater than zero.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity


Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer


    Public Partial Class CLS_ComplementosPagosDAL
		Inherits Facturak.CLS_BaseDataObject

        '******************************************
        'METADATA PROPERTIES
        '******************************************
        '<PROPERTY_GENERATOR>

        Public Const m_BookName As String = "ComplementosPagos"
        ''' <summary>
        ''' Each BookNameN pairs with m_FieldNameN and m_HeaderTableNameN below; the queries in this
        ''' class use book 2 for CLS_Pago rows, book 3 for CLS_DoctoRelacionado rows and book 4 for
        ''' CLS_Impuestos rows.
        ''' </summary>
        Public Const m_BookName2 As String = "ComplementosPagosPago"
        Public Const m_BookName3 As String = "ComplementosPagosDoctoRelacionado"
        Public Const m_BookName4 As String = "ComplementosPagosImpuestos"
        Public Const m_BookName5 As String = "ComplementosPagosRetencion"
        Public Const m_BookName6 As String = "ComplementosPagosTraslado"
        Public Const m_BookName7 As String = "ComplementosPagosTotales"


        ''' <summary>
        ''' Held as Object and cast back to the concrete FieldNames type by the matching FieldName
        ''' property, so each instance owns its own FieldNames object.
        ''' </summary>
        Private m_FieldName As Object = New Facturak.Entity.CLS_ComplementosPagosInfo.FieldNames

        Private m_FieldName2 As Object = New Facturak.Entity.CLS_Pago.FieldNames

        Private m_FieldName3 As Object = New Facturak.Entity.CLS_DoctoRelacionado.FieldNames

        Private m_FieldName4 As Object = New Facturak.Entity.CLS_Impuestos.FieldNames

        Private m_FieldName5 As Object = New Facturak.Entity.CLS_Retencion.FieldNames

        Private m_FieldName6 As Object = New Facturak.Entity.CLS_Traslado.FieldNames

        Private m_FieldName7 As Object = New Facturak.Entity.CLS_PagosTotales.FieldNames

        '<PROPERTY_GENERATOR>

        Public ReadOnly Overridable Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        Public ReadOnly Overridable Property BookName2() As String
            Get
                Return m_BookName2
            End Get
        End Property
        Public ReadOnly Overridable Property BookName3() As String
            Get
                Return m_BookName3
            End Get
        End Property
        Public ReadOnly Overridable Property BookName4() As String
            Get
                Return m_BookName4
            End Get
        End Property
        Public ReadOnly Overridable Property BookName5() As String
            Get
                Return m_BookName5
            End Get
        End Property
        Public ReadOnly Overridable Property BookName6() As String
            Get
                Return m_BookName6
            End Get
        End Property
        Public ReadOnly Overridable Property BookName7() As String
            Get
                Return m_BookName7
            End Get
        End Property


        '<PROPERTY_GENERATOR>
        Private ReadOnly Property m_HeaderTableName() As String
            Get
                ' Not cached: every read calls GetHeaderTableName again, and the value is an empty
                ' string whenever that method's guard fails.
                Return Me.GetHeaderTableName(BookName)
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName2() As String
            Get
                Return Me.GetHeaderTableName(BookName2)
            End Get
        End Property
        Private ReadOnly Property m_HeaderTableName3() As String
            Get
                Return Me.GetHeaderTableName(BookName3)
            End Get
        End Property
        Private ReadOnly Property m_HeaderTableName4() As String
            Get
                Return Me.GetHeaderTableName(BookName4)
            End Get
        End Property
        Private ReadOnly Property m_HeaderTableName5() As String
            Get
                Return Me.GetHeaderTableName(BookName5)
            End Get
        End Property
        Private ReadOnly Property m_HeaderTableName6() As String
            Get
                Return Me.GetHeaderTableName(BookName6)
            End Get
        End Property
        Private ReadOnly Property m_HeaderTableName7() As String
            Get
                Return Me.GetHeaderTableName(BookName7)
            End Get
        End Property


        '<PROPERTY_GENERATOR>
        Public ReadOnly Overridable Property FieldName() As Facturak.Entity.CLS_ComplementosPagosInfo.FieldNames
            Get
                ' The cast only succeeds because the field was created with exactly this type;
                ' assigning an object of another type to the field would make this getter throw
                ' InvalidCastException.
                Return CType(m_FieldName, Facturak.Entity.CLS_ComplementosPagosInfo.FieldNames)
            End Get
        End Property

        Public ReadOnly Overridable Property FieldName2() As Facturak.Entity.CLS_Pago.FieldNames
            Get
                Return CType(m_FieldName2, Facturak.Entity.CLS_Pago.FieldNames)
            End Get
        End Property

        Public ReadOnly Overridable Property FieldName3() As Facturak.Entity.CLS_DoctoRelacionado.FieldNames
            Get
                Return CType(m_FieldName3, Facturak.Entity.CLS_DoctoRelacionado.FieldNames)
            End Get
        End Property

        Public ReadOnly Overridable Property FieldName4() As Facturak.Entity.CLS_Impuestos.FieldNames
            Get
                Return CType(m_FieldName4, Facturak.Entity.CLS_Impuestos.FieldNames)
            End Get
        End Property
        Public ReadOnly Overridable Property FieldName5() As Facturak.Entity.CLS_Retencion.FieldNames
            Get
                Return CType(m_FieldName5, Facturak.Entity.CLS_Retencion.FieldNames)
            End Get
        End Property
        Public ReadOnly Overridable Property FieldName6() As Facturak.Entity.CLS_Traslado.FieldNames
            Get
                Return CType(m_FieldName6, Facturak.Entity.CLS_Traslado.FieldNames)
            End Get
        End Property
        Public ReadOnly Overridable Property FieldName7() As Facturak.Entity.CLS_PagosTotales.FieldNames
            Get
                Return CType(m_FieldName7, Facturak.Entity.CLS_PagosTotales.FieldNames)
            End Get
        End Property



        ''' <summary>
        ''' Resolves a book name to its table name through a new CLS_MAESTRA instance, but only when
        ''' the global configuration exists and this object has a connection string; otherwise the
        ''' result stays empty.
        ''' </summary>
        Private Function GetHeaderTableName(ByVal book As String) As String
            Dim ResultName As String = String.Empty

            If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                Dim DAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                ResultName = DAL.GetHeaderTableName(book)
            Else
            End If

            ' Callers test for an empty name rather than catching an exception, so an empty string
            ' is how a missing configuration or connection reaches them.
            Return ResultName
        End Function


        Const m_BookNameR4 As String = "RecepcionPagosImpuestos"
        Const m_BookNameR5 As String = "RecepcionPagosRetencion"
        Const m_BookNameR6 As String = "RecepcionPagosTraslado"

        ''' <summary>
        ''' Returns True when the table behind the "gMaestra" book, reached through the connection
        ''' string passed in rather than this object's own, holds at least one row with a positive
        ''' num_doc and the given UUID.
        ''' </summary>
        Public Function GetComplementoPagoByOperationID(ByVal UUID As String, ByVal GuadataConnectionString As String) As Boolean


            Dim Result As Boolean = False
            Dim ResultsTable As New DataTable()
            Dim sql As String

            Try
                Dim HeaderTableName As String

                Dim mngr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                mngr.ConnectionString = GuadataConnectionString

                ' An empty table name skips the query and leaves the result False, so a lookup
                ' failure and "no such UUID" look the same to the caller.
                HeaderTableName = mngr.GetHeaderTableName("gMaestra")

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' Single quotes inside UUID are doubled so the value stays within the quoted
                    ' SQL literal; for example, ab'c becomes ab''c.
                    sql = String.Format("select * from {0} where (num_doc > 0) and (UUID='{1}');", HeaderTableName, Replace(UUID, "'", "''"))

                    ResultsTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, GuadataConnectionString)
                    If ResultsTable IsNot Nothing AndAlso ResultsTable.Rows.Count > 0 Then
                        Result = True

                    End If

                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return Result
        End Function




        ''' <summary>
        ''' Lists pagos for an RFC, each built through GetEntityObject2, so each item also carries
        ''' its related documents and taxes.
        ''' </summary>
        Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of CLS_Pago)
            Dim Sql As String
            Dim ResultsTable As New DataTable()
            Dim HeaderTableName As String

            Dim ResultObjects As New List(Of CLS_Pago)

            Try
                Dim mngr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                mngr.ConnectionString = ConnectionString

                HeaderTableName = mngr.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Sql = String.Format("select * from {0} where num_doc > 0 and RFC='{1}'", HeaderTableName, Replace(RFC, "'", "''"))

                    ' In VB a Nothing string compares equal to "", so both Nothing and an empty
                    ' Generated leave out the IsGenerated filter.
                    If Generated <> "" Then
                        Sql &= String.Format(" and IsGenerated = '{0}'", Replace(Generated, "'", "''"))
                    End If

                    ' Rows are mapped in the order the database returns them, because this query
                    ' has no ORDER BY.
                    ResultsTable = ExecuteDatatable(Sql, Nothing, Nothing)
                    If ResultsTable IsNot Nothing AndAlso ResultsTable.Rows.Count > 0 Then
                        For Each ResultRow As DataRow In ResultsTable.Rows
                            ResultObjects.Add(GetEntityObject2(ResultRow))
                        Next
                    End If
                End If

                Return ResultObjects

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Looks up related-document rows whose IdDocumento equals the given UUID; each row is
        ''' mapped by GetEntityObject3, which loads no child records.
        ''' </summary>
        Public Function GetDocumentsByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)
            Dim Sql As String
            Dim ResultsTable As New DataTable()
            Dim HeaderTableName As String

            Dim ResultObjects As New List(Of CLS_DoctoRelacionado)

            Try
                Dim mngr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                mngr.ConnectionString = ConnectionString

                HeaderTableName = mngr.GetHeaderTableName(m_BookName3)

                If Not String.IsNullOrEmpty(HeaderTableName) Then

                    ' Ordering by num_doc keeps the returned list in storage order, for example
                    ' documents 5, 9 and 12 come back in that sequence.
                    Sql = String.Format("select * from {0} where (num_doc > 0) and (IdDocumento='{1}') order by num_doc;", HeaderTableName, Replace(UUID, "'", "''"))


                    ResultsTable = ExecuteDatatable(Sql, Nothing, Nothing)

                    If ResultsTable IsNot Nothing AndAlso ResultsTable.Rows.Count > 0 Then
                        For Each ResultRow As DataRow In ResultsTable.Rows
                            ResultObjects.Add(GetEntityObject3(ResultRow))

                        Next
                    End If
                End If

                Return ResultObjects

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds a three-column table (UUID, PUUID, PImporte) with one row for each pago that pays
        ''' the given document, where PUUID is the UUID of the invoice linked to that pago, or empty
        ''' when the pago has no linked book.
        ''' </summary>
        Public Function GetComprobantesByUUID(ByVal UUID As String, Optional connectionStringGuardata As String = "") As DataTable
            Dim Sql As String
            Dim ResultsTable As New DataTable()
            Dim PagosTable As New DataTable()
            Dim HeaderTableName As String
            Dim HeaderTableName2 As String

            Try
                Dim mngr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                mngr.ConnectionString = ConnectionString
                Dim gFacturas As New Facturak.CLS_BaseDataObject()
                gFacturas.ConnectionString = ConnectionString

                ' A non-empty override that differs from this object's connection string replaces
                ' both the table-name resolver and the query object, so the lookups and every
                ' query run against the other database.
                If connectionStringGuardata <> "" And ConnectionString <> connectionStringGuardata Then

                    mngr = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                    mngr.ConnectionString = connectionStringGuardata
                    gFacturas = New Facturak.CLS_BaseDataObject()
                    gFacturas.ConnectionString = connectionStringGuardata
                End If

                ' Both table names come from the same resolver, so the pagos table and the
                ' related-documents table always come from the same database.
                HeaderTableName = mngr.GetHeaderTableName(m_BookName2)
                HeaderTableName2 = mngr.GetHeaderTableName(m_BookName3)

                If Not String.IsNullOrEmpty(HeaderTableName) Then

                    ' Because the WHERE clause tests B.IdDocumento, only pagos that have a
                    ' matching related document come back, one row per match. The ISNULL calls
                    ' turn null invoice ids into empty strings, which the test on
                    ' ComprobanteBookId below relies on.
                    Sql = String.Format("select ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, B.ImpPagado from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento='{2}'", HeaderTableName, HeaderTableName2, Replace(UUID, "'", "''"))
                    PagosTable = gFacturas.ExecuteDatatable(Sql, Nothing, Nothing)

                    If PagosTable IsNot Nothing AndAlso PagosTable.Rows.Count > 0 Then


                        ' Columns are added only after at least one pago is found, so when nothing
                        ' matches the caller gets a DataTable with no columns and no rows.
                        ResultsTable.Columns.Add("UUID", Type.GetType("System.String"))
                        ResultsTable.Columns.Add("PUUID", Type.GetType("System.String"))
                        ResultsTable.Columns.Add("PImporte", Type.GetType("System.String"))

                        For Each ResultRow As DataRow In PagosTable.Rows

                            ' A ComprobanteBookId made only of spaces passes this test but trims
                            ' to "", and then IsNumericId rejects it and the whole call throws.
                            If ResultRow("ComprobanteBookId") <> "" Then

                                Dim FacturasTable As New DataTable()
                                Dim ComprobanteBookId As String = CStr(ResultRow("ComprobanteBookId")).Trim()
                                Dim ComprobanteId As String = CStr(ResultRow("ComprobanteId")).Trim()
                                ' Both ids are spliced straight into the SQL text, including the
                                ' table name, so only plain digit strings are accepted; a
                                ' FormatException here ends the whole call and discards any rows
                                ' already built.
                                If Not IsNumericId(ComprobanteBookId) OrElse Not IsNumericId(ComprobanteId) Then
                                    Throw New FormatException("ComprobanteBookId and ComprobanteId must be numeric.")
                                End If
                                ' The invoice table name is "dbENC" followed by the book id; for
                                ' example, book "12" and id "345" give: select UUID from dbENC12
                                ' where num_doc =345.
                                Sql = "select UUID from dbENC" + ComprobanteBookId + " where num_doc =" + ComprobanteId
                                FacturasTable = gFacturas.ExecuteDatatable(Sql, Nothing, Nothing)
                                ' When the invoice row is not found, no output row is added for
                                ' this pago, so the result can have fewer rows than PagosTable.
                                If FacturasTable IsNot Nothing AndAlso FacturasTable.Rows.Count > 0 Then
                                    Dim rowits As DataRow = ResultsTable.NewRow()
                                    rowits("UUID") = UUID
                                    rowits("PUUID") = FacturasTable.Rows(0)("UUID")
                                    rowits("PImporte") = ResultRow("ImpPagado")
                                    ResultsTable.Rows.Add(rowits)
                                End If
                            Else
                                ' A pago with no linked invoice book still appears in the result,
                                ' with an empty PUUID and its paid amount.
                                Dim rowits As DataRow = ResultsTable.NewRow()
                                rowits("UUID") = UUID
                                rowits("PUUID") = ""
                                rowits("PImporte") = ResultRow("ImpPagado")
                                ResultsTable.Rows.Add(rowits)
                            End If

                        Next
                    End If
                End If

                Return ResultsTable

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Accepts only non-empty strings of ASCII digits 0 to 9; for example, "042" passes, while
        ''' "", "-5", "1.0" and " 7" fail, which is why callers trim first.
        ''' </summary>
        Private Shared Function IsNumericId(ByVal value As String) As Boolean
            If String.IsNullOrEmpty(value) Then
                Return False
            End If
            For Each c As Char In value
                If c < "0"c OrElse c > "9"c Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Returns Nothing when the table name cannot be resolved or no row matches; when several
        ''' rows match, only the first one is mapped.
        ''' </summary>
        Public Function GetComplementoByGenericId(ByVal GenericOperationId As Integer) As CLS_ComplementosPagosInfo

            Dim Sql As String
            Dim ResultsTable As New DataTable()
            Dim HeaderTableName As String
            Dim ResultsObject As CLS_ComplementosPagosInfo = Nothing

            Try
                Dim mngr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                mngr.ConnectionString = ConnectionString

                HeaderTableName = mngr.GetHeaderTableName(m_BookName)
                ' This early return happens inside the Try and gives Nothing, whereas
                ' GetComplementoByOperationId returns an empty instance in the same case.
                If String.IsNullOrEmpty(HeaderTableName) Then Return ResultsObject
                Sql = String.Format("select * from {0} where (num_doc > 0) and (OperacionGenericId={1});", HeaderTableName, GenericOperationId)

                ResultsTable = ExecuteDatatable(Sql, Nothing, Nothing)
                If ResultsTable IsNot Nothing AndAlso ResultsTable.Rows.Count > 0 Then

                    ResultsObject = GetEntityObject(ResultsTable.Rows(0))
                End If

                Return ResultsObject

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Unlike GetComplementoByGenericId, a miss returns a freshly constructed
        ''' CLS_ComplementosPagosInfo rather than Nothing, so callers cannot test for Nothing to
        ''' detect "not found".
        ''' </summary>
        Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_ComplementosPagosInfo

            Dim Sql As String
            Dim ResultsTable As New DataTable()
            Dim HeaderTableName As String
            ' This default instance is what the caller receives when the table name is empty or no
            ' row matches.
            Dim ResultsObject As New CLS_ComplementosPagosInfo

            Try
                Dim mngr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                mngr.ConnectionString = ConnectionString

                HeaderTableName = mngr.GetHeaderTableName(m_BookName)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Sql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1} and OperacionBookId={2});", HeaderTableName, OperationId, OperationBookId)

                    ResultsTable = Me.ExecuteDatatable(Sql, Nothing, Nothing)

                    If ResultsTable IsNot Nothing AndAlso ResultsTable.Rows.Count > 0 Then

                        ResultsObject = GetEntityObject(ResultsTable.Rows(0))
                    End If
                End If

                Return ResultsObject

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a header row and eagerly loads its whole tree: one query for the pagos, then two
        ''' per pago (documents and taxes). For example, a header with 3 pagos costs 1 + 3 × 2 = 7
        ''' ExecuteDatatable calls after the header query.
        ''' </summary>
        Private Function GetEntityObject(ByVal row As DataRow) As CLS_ComplementosPagosInfo
            Dim TmpEntity As CLS_ComplementosPagosInfo = Nothing

            If row IsNot Nothing Then
                TmpEntity = New CLS_ComplementosPagosInfo

                TmpEntity.Id = CInt(row.Item("NUM_DOC"))
                TmpEntity.Version = row.Item("Version").ToString

                TmpEntity.Pagos = New List(Of CLS_Pago)

                ' The header's NUM_DOC is the key that child pago rows store in their OperacionId
                ' column.
                TmpEntity.Pagos = GetComplementoByOperationId2(TmpEntity.Id)

                ' OperacionId has no null guard, so a DBNull here makes CInt throw; the two
                ' columns below read as 0 when null.
                TmpEntity.OperacionId = CInt(row.Item("OperacionId"))
                ' IIf evaluates both branches, which is harmless here because reading row.Item
                ' does not throw on DBNull; only the chosen value reaches CInt.
                TmpEntity.OperacionBookId = CInt(IIf(IsDBNull(row.Item("OperacionBookId")), 0, row.Item("OperacionBookId")))

                TmpEntity.OperacionGenericId = CInt(IIf(IsDBNull(row.Item("OperacionGenericId")), 0, row.Item("OperacionGenericId")))



            End If

            Return TmpEntity
        End Function

        ''' <summary>
        ''' Returns every pago row whose OperacionId matches the given header NUM_DOC, each fully
        ''' loaded with its children; when nothing matches, the list is empty rather than Nothing.
        ''' </summary>
        Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As List(Of CLS_Pago)

            Dim Sql As String
            Dim ResultsTable As New DataTable()
            Dim HeaderTableName As String

            Dim ResultObjects As New List(Of CLS_Pago)

            Try
                Dim mngr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                mngr.ConnectionString = ConnectionString

                HeaderTableName = mngr.GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' OperationId is an Integer, so it is formatted without quotes, for example
                    ' (OperacionId=42).
                    Sql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", HeaderTableName, OperationId)

                    ResultsTable = ExecuteDatatable(Sql, Nothing, Nothing)

                    If ResultsTable IsNot Nothing AndAlso ResultsTable.Rows.Count > 0 Then
                        For Each ResultRow As DataRow In ResultsTable.Rows
                            ResultObjects.Add(GetEntityObject2(ResultRow))

                        Next
                    End If
                End If
                Return ResultObjects

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Maps one pago row and then loads its children by the pago's own NUM_DOC, so a pago's
        ''' documents and taxes are fetched through two separate queries.
        ''' </summary>
        Private Function GetEntityObject2(ByVal row As DataRow) As CLS_Pago
            Dim TmpEntity As CLS_Pago = Nothing

            If row IsNot Nothing Then
                TmpEntity = New CLS_Pago

                TmpEntity.Id = CInt(row.Item("NUM_DOC"))
                ' CStr throws on DBNull, so every column read here must be non-null in the row,
                ' except ComprobanteId and ComprobanteBookId, which read as "" when null.
                TmpEntity.FechaPago = CStr(row.Item("FechaPago"))
                TmpEntity.FormaDePagoP = CStr(row.Item("FormaDePagoP"))
                TmpEntity.MonedaP = CStr(row.Item("MonedaP"))
                TmpEntity.TipoCambioP = CStr(row.Item("TipoCambioP"))
                TmpEntity.Monto = CStr(row.Item("Monto"))
                TmpEntity.NumOperacion = CStr(row.Item("NumOperacion"))
                TmpEntity.RfcEmisorCtaOrd = CStr(row.Item("RfcEmisorCtaOrd"))
                TmpEntity.NomBancoOrdExt = CStr(row.Item("NomBancoOrdExt"))
                TmpEntity.CtaOrdenante = CStr(row.Item("CtaOrdenante"))
                TmpEntity.RfcEmisorCtaBen = CStr(row.Item("RfcEmisorCtaBen"))
                TmpEntity.CtaBeneficiario = CStr(row.Item("CtaBeneficiario"))
                TmpEntity.TipoCadPago = CStr(row.Item("TipoCadPago"))
                TmpEntity.CertPago = CStr(row.Item("CertPago"))
                TmpEntity.CadPago = CStr(row.Item("CadPago"))
                TmpEntity.SelloPago = CStr(row.Item("SelloPago"))

                TmpEntity.Documentos = New List(Of CLS_DoctoRelacionado)
                ' Documents link to the pago through their OperacionId column, which holds this
                ' pago's NUM_DOC.
                TmpEntity.Documentos = GetComplementoByOperationId3(TmpEntity.Id)

                TmpEntity.Impuestos = New List(Of CLS_Impuestos)
                ' Taxes use the same link, so a pago with no tax rows gets an empty list.
                TmpEntity.Impuestos = GetComplementoByOperationId4(TmpEntity.Id)

                TmpEntity.RFC = CStr(row.Item("RFC"))
                TmpEntity.IsGenerated = CStr(row.Item("IsGenerated"))
                ' A null ComprobanteId or ComprobanteBookId becomes "", the same value the join
                ' query in GetComprobantesByUUID produces with ISNULL.
                TmpEntity.ComprobanteId = CStr(IIf(IsDBNull(row.Item("ComprobanteId")), "", row.Item("ComprobanteId")))
                TmpEntity.ComprobanteBookId = CStr(IIf(IsDBNull(row.Item("ComprobanteBookId")), "", row.Item("ComprobanteBookId")))


            End If

            Return TmpEntity
        End Function

        ''' <summary>
        ''' Same lookup as GetComplementoByOperationId2, but against the related-documents book; the
        ''' rows are mapped flat, with no further queries.
        ''' </summary>
        Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of CLS_DoctoRelacionado)

            Dim Sql As String
            Dim ResultsTable As New DataTable()
            Dim HeaderTableName As String

            Dim ResultObjects As New List(Of CLS_DoctoRelacionado)

            Try
                Dim mngr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                mngr.ConnectionString = ConnectionString

                HeaderTableName = mngr.GetHeaderTableName(m_BookName3)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Sql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", HeaderTableName, OperationId)

                    ResultsTable = ExecuteDatatable(Sql, Nothing, Nothing)

                    If ResultsTable IsNot Nothing AndAlso ResultsTable.Rows.Count > 0 Then
                        For Each ResultRow As DataRow In ResultsTable.Rows
                            ResultObjects.Add(GetEntityObject3(ResultRow))

                        Next
                    End If
                End If
                Return ResultObjects

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Apart from Id, every value is copied as a string; TipoCambioDR and NumParcialidad turn
        ''' DBNull into "", while any other null column makes CStr throw.
        ''' </summary>
        Private Function GetEntityObject3(ByVal row As DataRow) As CLS_DoctoRelacionado
            Dim TmpEntity As CLS_DoctoRelacionado = Nothing

            If row IsNot Nothing Then
                TmpEntity = New CLS_DoctoRelacionado

                TmpEntity.Id = CInt(row.Item("NUM_DOC"))
                TmpEntity.IdDocumento = CStr(row.Item("IdDocumento"))
                TmpEntity.Serie = CStr(row.Item("Serie"))
                TmpEntity.Folio = CStr(row.Item("Folio"))
                TmpEntity.MonedaDR = CStr(row.Item("MonedaDR"))
                ' A null exchange rate is stored as "", so callers see an empty string rather than
                ' a missing value.
                TmpEntity.TipoCambioDR = CStr(IIf(IsDBNull(row.Item("TipoCambioDR")), "", row.Item("TipoCambioDR")))
                TmpEntity.MetodoDePagoDR = CStr(row.Item("MetodoDePagoDR"))
                TmpEntity.NumParcialidad = CStr(IIf(IsDBNull(row.Item("NumParcialidad")), "", row.Item("NumParcialidad")))
                TmpEntity.ImpSaldoAnt = CStr(row.Item("ImpSaldoAnt"))
                TmpEntity.ImpPagado = CStr(row.Item("ImpPagado"))
                TmpEntity.ImpSaldoInsoluto = CStr(row.Item("ImpSaldoInsoluto"))
                TmpEntity.ObjetoImpDR = CStr(row.Item("ObjetoImpDR"))


            End If

            Return TmpEntity
        End Function

        ''' <summary>
        ''' Loads the tax rows whose OperacionId equals the given pago NUM_DOC; an unresolved table
        ''' name or no matching rows gives an empty list.
        ''' </summary>
        Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of CLS_Impuestos)

            Dim Sql As String
            Dim ResultsTable As New DataTable()
            Dim HeaderTableName As String

            Dim ResultObjects As New List(Of CLS_Impuestos)

            Try
                Dim mngr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                mngr.ConnectionString = ConnectionString

                HeaderTableName = mngr.GetHeaderTableName(m_BookName4)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Sql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", HeaderTableName, OperationId)

                    ResultsTable = ExecuteDatatable(Sql, Nothing, Nothing)

                    If ResultsTable IsNot Nothing AndAlso ResultsTable.Rows.Count > 0 Then
                        For Each ResultRow As DataRow In ResultsTable.Rows
                            ' Each row goes through GetEntityObject4, and the list keeps the order
                            ' in which the database returns the rows.
                            ResultObjects.Add(GetEntityObject4(ResultRow))

                        Next
                    End If
                End If
                Return ResultObjects

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class


End Namespace
