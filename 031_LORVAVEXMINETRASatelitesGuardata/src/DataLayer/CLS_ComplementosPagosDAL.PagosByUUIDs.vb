' Marks payment-complement rows as generated, returns payment rows for related-document UUIDs in
' three ways, lists payment headers in a date range, and makes sure header tables have required
' columns and template definitions. The UUID queries all join related document to payment by
' operation id, then payment to master by NUM_DOC, and select the same columns, so their result
' tables have the same shape. Each query picks its master table from BookName2. The table-based
' variants depend on temp tables that must already exist on the connection passed in. CheckFields
' runs its header checks in a fixed order, each keyed by the template id of an active
' configuration row.
Imports System.Text
Imports LORVAVEX.EVRERA.BusinessLayer.CLS_AlphaNumericCodes
Imports LORVAVEX.EVRERA.SecurityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Helper

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
    Partial Public Class CLS_ComplementosPagosDAL
        Inherits Facturak.CLS_BaseDataObject

        ''' <summary>
        ''' Sets IsGenerated and the two voucher ids on row PagoId of the book m_BookName2. All
        ''' three are sent as non-text fields, so they go unquoted. A positive count from
        ''' UpdateinBook is returned as is, and a zero or negative count becomes 0, so -1 comes back
        ''' as 0.
        ''' </summary>
        Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal ConexionDataBase As String) As Integer
            Try
                Dim fields As New List(Of CLS_FieldValues)
                fields.Add(New CLS_FieldValues("IsGenerated", CStr(1), ModEnums.FieldType.NonTextField))
                fields.Add(New CLS_FieldValues("ComprobanteId", CStr(ComprobanteId), ModEnums.FieldType.NonTextField))
                fields.Add(New CLS_FieldValues("ComprobanteBookId", CStr(ComprobanteBookId), ModEnums.FieldType.NonTextField))
                Dim rowAffects As Integer = Functions.UpdateinBook(m_BookName2, fields, Nothing, PagoId, ConexionDataBase)
                Return CInt(IIf(rowAffects > 0, rowAffects, 0))
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Takes a comma-separated UUID string and returns every matching related-document row
        ''' joined to its payment and master. The UUIDs are requoted by QuoteUUIDList before they
        ''' are placed in the IN list. Errors are rethrown as a new exception that carries only the
        ''' original message.
        ''' </summary>
        Public Function GetPagosDtByUUIDs(UUIDs As String, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPago As CLS_Pago.FieldNames, ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames) As DataTable
            Try

                Dim Mae As New CLS_MAESTRA
                Dim gMaestra_HeadTable As String = String.Empty
                ' When BookName2 is the SAT payment book, the master is looked up as
                ' "gMaestraSAT"; any other book joins against the plain "gMaestra" header table.
                If BookName2 = "ComplementosPagosPagoSAT" Then
                    gMaestra_HeadTable = Mae.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
                Else
                    gMaestra_HeadTable = Mae.GetHeaderTableName("gMaestra")
                End If
                Dim ComPagHeadTable As String = Mae.GetHeaderTableName(BookName2)
                Dim ComPagDoctRelHeadTable As String = Mae.GetHeaderTableName(BookName3)

                Dim query As New StringBuilder

                ' NULL payment amounts become 0 and are rounded to two decimals, so ImportePago is
                ' never NULL even if the payment has no amount.
                query.AppendLine(String.Format("SELECT PAG.{0} AS [FechaPagoPago], MAESTRA.{1} AS [UUIDPago], ISNULL(MAESTRA.{2},'') AS [SeriePago], MAESTRA.{3} AS [FolioPago], CAST( ISNULL(PAG.{4},0) AS DECIMAL(19,2)) AS [ImportePago],", FieldsPago.FechaPago, FieldsMaestra.uuid, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsPago.Monto))
                ' The amount columns test for '' before casting, because casting an empty string
                ' to DECIMAL fails. A NULL partial number defaults to 1. For example, ImpPagado ''
                ' yields 0 and NULL yields 0, while '12.345' yields 12.35.
                query.AppendLine(String.Format("ISNULL(DOCREL.{0},1) AS [ParcialidadPago], CASE WHEN DOCREL.{1} = '' THEN 0 ELSE CAST(ISNULL(DOCREL.{1},0) AS DECIMAL(19,2)) END AS [ImportePagado], CASE WHEN DOCREL.{2} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{2},0) AS DECIMAL(19,2)) END AS [SaldoAnterior], CASE WHEN DOCREL.{3} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{3},0) AS DECIMAL(19,2)) END AS [SaldoActual], DOCREL.{4} as [UUIDDoctoRel],", FieldsDocto.NumParcialidad, FieldsDocto.ImpPagado, FieldsDocto.ImpSaldoAnt, FieldsDocto.ImpSaldoInsoluto, FieldsDocto.IdDocumento))
                query.AppendLine(String.Format("CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoPago],", FieldsMaestra.Cancelado))
                query.AppendLine(String.Format("ISNULL(PAG.{0},'') AS [MonedaPago],", FieldsPago.MonedaP))
                ' A missing exchange rate defaults to 1 and a missing currency to '', so rows in
                ' the base currency can be used without NULL checks.
                query.AppendLine(String.Format("ISNULL(PAG.{0},1) AS [TipoCambioPago]", FieldsPago.TipoCambioP))
                query.AppendLine(String.Format("FROM {0} DOCREL ", ComPagDoctRelHeadTable))
                query.AppendLine(String.Format("INNER JOIN {0} PAG ON DOCREL.{1} = PAG.{2} ", ComPagHeadTable, FieldsDocto.OperacionId, FieldsPago.ID))
                ' Payments are matched to the master by the master's NUM_DOC, so a payment whose
                ' OperacionId has no master row is dropped by the inner join.
                query.AppendLine(String.Format("INNER JOIN {0} MAESTRA ON PAG.{1} = MAESTRA.{2} ", gMaestra_HeadTable, FieldsPago.OperacionId, "NUM_DOC"))
                ' An empty or Nothing UUID string produces WHERE 1=2, which returns a table with
                ' the full column set and no rows instead of querying without a filter.
                If Not String.IsNullOrEmpty(UUIDs) Then
                    query.AppendLine(String.Format("WHERE DOCREL.{0} IN ({1}) ;", FieldsDocto.IdDocumento, QuoteUUIDList(UUIDs)))
                Else
                    query.AppendLine(String.Format("WHERE 1=2 ;"))
                End If

                ' Runs against CONFIG.CONN_STRING_BOOK with a timeout argument of 900, not against
                ' this object's own connection string.
                Return SqlHelper.ExecuteDatatable(query.ToString, CONFIG.CONN_STRING_BOOK, 900)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Normalizes a comma-separated list so each item is wrapped in single quotes exactly once,
        ''' with inner quotes doubled. Example: "abc, 'd''e' ,x'y" gives "'abc','d''e','x''y'". An
        ''' empty item, as in "a,,b", becomes ''.
        ''' </summary>
        Private Shared Function QuoteUUIDList(UUIDs As String) As String
            Dim items As New List(Of String)
            For Each item As String In UUIDs.Split(","c)
                Dim value As String = item.Trim()
                ' An item that already arrives quoted has its outer quotes removed and its doubled
                ' quotes collapsed first, so it is not escaped twice. A lone "'" has length 1, is
                ' left as is, and becomes ''''.
                If value.Length >= 2 AndAlso value.StartsWith("'") AndAlso value.EndsWith("'") Then
                    value = value.Substring(1, value.Length - 2).Replace("''", "'")
                End If
                items.Add("'" & value.Replace("'", "''") & "'")
            Next
            Return String.Join(",", items)
        End Function

        ''' <summary>
        ''' Same result shape as GetPagosDtByUUIDs, but the UUIDs come from the table named
        ''' TableNameUUID. That table must hold a column named like FieldsMaestra.uuid and be
        ''' reachable on Connection; for a # temp table this means the session that created it.
        ''' </summary>
        Public Function GetPagosDtByUUIDs2(ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPago As CLS_Pago.FieldNames, ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames, TableNameUUID As String, ByRef Connection As SqlClient.SqlConnection) As DataTable
            Try
                Dim Mae As New CLS_MAESTRA
                Dim gMaestra_HeadTable As String = String.Empty
                If BookName2 = "ComplementosPagosPagoSAT" Then
                    gMaestra_HeadTable = Mae.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
                Else
                    gMaestra_HeadTable = Mae.GetHeaderTableName("gMaestra")
                End If
                Dim ComPagHeadTable As String = Mae.GetHeaderTableName(BookName2)
                Dim ComPagDoctRelHeadTable As String = Mae.GetHeaderTableName(BookName3)

                Dim query As New StringBuilder
                query.AppendLine(String.Format("SELECT PAG.{0} AS [FechaPagoPago], MAESTRA.{1} AS [UUIDPago], ISNULL(MAESTRA.{2},'') AS [SeriePago], MAESTRA.{3} AS [FolioPago], CAST( ISNULL(PAG.{4},0) AS DECIMAL(19,2)) AS [ImportePago],", FieldsPago.FechaPago, FieldsMaestra.uuid, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsPago.Monto))
                query.AppendLine(String.Format("ISNULL(DOCREL.{0},1) AS [ParcialidadPago], CASE WHEN DOCREL.{1} = '' THEN 0 ELSE CAST(ISNULL(DOCREL.{1},0) AS DECIMAL(19,2)) END AS [ImportePagado], CASE WHEN DOCREL.{2} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{2},0) AS DECIMAL(19,2)) END AS [SaldoAnterior], CASE WHEN DOCREL.{3} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{3},0) AS DECIMAL(19,2)) END AS [SaldoActual], DOCREL.{4} as [UUIDDoctoRel],", FieldsDocto.NumParcialidad, FieldsDocto.ImpPagado, FieldsDocto.ImpSaldoAnt, FieldsDocto.ImpSaldoInsoluto, FieldsDocto.IdDocumento))
                query.AppendLine(String.Format("CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoPago],", FieldsMaestra.Cancelado))
                query.AppendLine(String.Format("ISNULL(PAG.{0},'') AS [MonedaPago],", FieldsPago.MonedaP))
                query.AppendLine(String.Format("ISNULL(PAG.{0},1) AS [TipoCambioPago]", FieldsPago.TipoCambioP))

                ' TableNameUUID is placed directly into the SQL text, so it must be a plain table
                ' name.
                query.AppendLine(String.Format("FROM {0} TMP ", TableNameUUID))
                ' The UUID table drives the join, so a UUID listed twice returns its
                ' related-document rows twice.
                query.AppendLine(String.Format("INNER JOIN {0} DOCREL ON TMP.{1} = DOCREL.{2}", ComPagDoctRelHeadTable, FieldsMaestra.uuid, FieldsDocto.IdDocumento))
                query.AppendLine(String.Format("INNER JOIN {0} PAG ON DOCREL.{1} = PAG.{2} ", ComPagHeadTable, FieldsDocto.OperacionId, FieldsPago.ID))
                query.AppendLine(String.Format("INNER JOIN {0} MAESTRA ON PAG.{1} = MAESTRA.{2} ;", gMaestra_HeadTable, FieldsPago.OperacionId, "NUM_DOC"))

                ' The same batch drops the UUID table after the select, so each table can be used
                ' for only one call; a second call with the same name fails.
                query.AppendLine(String.Format("DROP TABLE {0};", TableNameUUID))
                Return SqlHelper.ExecuteDatatable(query.ToString, Connection, 900)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Reads UUIDs from #TEMP_MAESTRA, which must already exist on Connection with UUID and
        ''' VERSION columns. The joined rows are stored in #TEMP_PAGOSTODOS and returned. Neither
        ''' #TEMPUUIDSPAGOS nor #TEMP_PAGOSTODOS may already exist on that connection, since SELECT
        ''' INTO creates them.
        ''' </summary>
        Public Function GetPagosDtByUUIDsCalculado(ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPago As CLS_Pago.FieldNames, ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
            Try
                Dim Mae As New CLS_MAESTRA
                Dim gMaestra_HeadTable As String = String.Empty
                If BookName2 = "ComplementosPagosPagoSAT" Then
                    gMaestra_HeadTable = Mae.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
                Else
                    gMaestra_HeadTable = Mae.GetHeaderTableName("gMaestra")
                End If
                Dim ComPagHeadTable As String = Mae.GetHeaderTableName(BookName2)
                Dim ComPagDoctRelHeadTable As String = Mae.GetHeaderTableName(BookName3)

                Dim query As New StringBuilder
                ' Only master rows whose VERSION is exactly '3.3' or '4.0' are copied, under the
                ' column name used by the join below. Rows with any other VERSION value are left
                ' out of the result.
                query.AppendLine(String.Format("SELECT UUID AS {0} INTO #TEMPUUIDSPAGOS FROM #TEMP_MAESTRA WHERE VERSION = '3.3' OR VERSION = '4.0'", FieldsMaestra.uuid))
                query.AppendLine(String.Format("SELECT PAG.{0} AS [FechaPagoPago], MAESTRA.{1} AS [UUIDPago], ISNULL(MAESTRA.{2},'') AS [SeriePago], MAESTRA.{3} AS [FolioPago], CAST( ISNULL(PAG.{4},0) AS DECIMAL(19,2)) AS [ImportePago],", FieldsPago.FechaPago, FieldsMaestra.uuid, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsPago.Monto))
                query.AppendLine(String.Format("ISNULL(DOCREL.{0},1) AS [ParcialidadPago], CASE WHEN DOCREL.{1} = '' THEN 0 ELSE CAST(ISNULL(DOCREL.{1},0) AS DECIMAL(19,2)) END AS [ImportePagado], CASE WHEN DOCREL.{2} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{2},0) AS DECIMAL(19,2)) END AS [SaldoAnterior], CASE WHEN DOCREL.{3} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{3},0) AS DECIMAL(19,2)) END AS [SaldoActual], DOCREL.{4} as [UUIDDoctoRel],", FieldsDocto.NumParcialidad, FieldsDocto.ImpPagado, FieldsDocto.ImpSaldoAnt, FieldsDocto.ImpSaldoInsoluto, FieldsDocto.IdDocumento))
                query.AppendLine(String.Format("CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoPago],", FieldsMaestra.Cancelado))
                query.AppendLine(String.Format("ISNULL(PAG.{0},'') AS [MonedaPago],", FieldsPago.MonedaP))
                query.AppendLine(String.Format("ISNULL(PAG.{0},1) AS [TipoCambioPago]", FieldsPago.TipoCambioP))
                ' The result goes into #TEMP_PAGOSTODOS rather than straight to the caller, so it
                ' is read back by the SELECT * two statements later.
                query.AppendLine(String.Format("INTO #TEMP_PAGOSTODOS", FieldsPago.TipoCambioP))

                query.AppendLine(String.Format("FROM #TEMPUUIDSPAGOS TMP "))
                query.AppendLine(String.Format("INNER JOIN {0} DOCREL ON TMP.{1} = DOCREL.{2}", ComPagDoctRelHeadTable, FieldsMaestra.uuid, FieldsDocto.IdDocumento))
                query.AppendLine(String.Format("INNER JOIN {0} PAG ON DOCREL.{1} = PAG.{2} ", ComPagHeadTable, FieldsDocto.OperacionId, FieldsPago.ID))
                query.AppendLine(String.Format("INNER JOIN {0} MAESTRA ON PAG.{1} = MAESTRA.{2} ;", gMaestra_HeadTable, FieldsPago.OperacionId, "NUM_DOC"))
                ' Only this statement returns rows; the table built by SELECT INTO stays on the
                ' connection after the call.
                query.AppendLine(String.Format("SELECT * FROM #TEMP_PAGOSTODOS;"))
                ' Only the UUID staging table is dropped here; #TEMP_PAGOSTODOS remains available
                ' to later batches on the same connection.
                query.AppendLine(String.Format("DROP TABLE #TEMPUUIDSPAGOS;"))

                Return SqlHelper.ExecuteDatatable(query.ToString, Connection, 900)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Lists payment-type master rows of origin Filter whose payment or stamping date falls in
        ''' a whole-day range. The column names are fixed SAT-suffixed names rather than the
        ''' FieldNames objects used by the other queries.
        ''' </summary>
        Public Function GetPagos(FechaInicial As Date, FechaFin As Date, ByVal ByFechaPago As Boolean, ByVal Filter As String) As DataTable
            Try
                Dim Mae As New CLS_MAESTRA
                Dim gMaestra_HeadTable As String = String.Empty
                If BookName2 = "ComplementosPagosPagoSAT" Then
                    gMaestra_HeadTable = Mae.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
                Else
                    gMaestra_HeadTable = Mae.GetHeaderTableName("gMaestra")
                End If
                Dim ComPagHeadTable As String = Mae.GetHeaderTableName(BookName2)
                Dim ComPagDoctRelHeadTable As String = Mae.GetHeaderTableName(BookName3)

                Dim query As New StringBuilder
                query.AppendLine(String.Format("SELECT GM.NUM_DOC AS ID, GM.RFCRECEPTORSAT, GM.RFCEMISORSAT, GM.RAZONSOCIALEMISORSAT, GM.FOLIOSAT, GM.SERIESAT, GM.UUIDSAT, PAGO.MONTOSAT, PAGO.FECHAPAGOSAT, GM.FECHATIMBRADOSAT, GM.FECHAFACTURACIONSAT  FROM {0} GM ", gMaestra_HeadTable))
                ' The LEFT join keeps masters that have no payment row, with MONTOSAT and
                ' FECHAPAGOSAT NULL. A master with several payment rows appears once per row.
                query.AppendLine(String.Format("LEFT OUTER JOIN {0} PAGO ON PAGO.OPERACIONIDSAT = GM.NUM_DOC ", ComPagHeadTable))
                ' A Nothing Filter becomes '' and single quotes are doubled, so O'X is compared as
                ' the literal O'X.
                query.AppendLine(String.Format("WHERE GM.ORIGENSAT = '{0}' AND GM.TIPOCOMPROBANTESAT = 'PAGO' ", If(Filter, "").Replace("'", "''")))
                ' ByFechaPago picks GM.FECHAPAGOSAT, otherwise GM.FECHATIMBRADOSAT. In both cases
                ' dateadd/datediff strip the time on both sides, so BETWEEN includes the whole
                ' first and last day, even a stamp late on the final day.
                If ByFechaPago Then
                    query.AppendLine(String.Format("AND dateadd(dd, datediff(dd, 0, GM.FECHAPAGOSAT), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{0}'), 0) AND dateadd(dd, datediff(dd, 0, '{1}'), 0)", FechaInicial.ToString("yyyy-MM-dd"), FechaFin.ToString("yyyy-MM-dd")))
                Else
                    query.AppendLine(String.Format("AND dateadd(dd, datediff(dd, 0, GM.FECHATIMBRADOSAT), 0) BETWEEN dateadd(dd, datediff(dd, 0, '{0}'), 0) AND dateadd(dd, datediff(dd, 0, '{1}'), 0)", FechaInicial.ToString("yyyy-MM-dd"), FechaFin.ToString("yyyy-MM-dd")))
                End If

                Return SqlHelper.ExecuteDatatable(query.ToString, CONFIG.CONN_STRING_BOOK, 900)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Looks up each book's active template id in dbCONF_BLOQ and hands it to that book's
        ''' header check, in the order payments, related documents, then the books m_BookName6 and
        ''' m_BookName5. An exception in one check stops the later ones and is rethrown with only
        ''' its message.
        ''' </summary>
        Public Function CheckFields() As Integer
            Try

                Dim query As String

                ' When no active row matches, ExecuteScalar returns Nothing and CInt gives 0. The
                ' two header checks shown then do nothing, because they act only when TemplateId >
                ' 0.
                query = String.Format(String.Format("SELECT CVE_DOC FROM dbCONF_BLOQ WHERE (DES_BLOQ = '{0}') AND (ESTATUS = 'A');", m_BookName2), "")
                Dim ComprobantePlantillaId As Object = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString)
                CheckFieldsHeaderComPagPag(m_BookName2, CInt(ComprobantePlantillaId))

                query = String.Format(String.Format("SELECT CVE_DOC FROM dbCONF_BLOQ WHERE (DES_BLOQ = '{0}') AND (ESTATUS = 'A');", m_BookName3), "")
                Dim ComprobantePlantillaId2 As Object = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString)
                CheckFieldsHeaderComPagDocRel(m_BookName3, CInt(ComprobantePlantillaId2))

                query = String.Format(String.Format("SELECT CVE_DOC FROM dbCONF_BLOQ WHERE (DES_BLOQ = '{0}') AND (ESTATUS = 'A');", m_BookName6), "")
                Dim ComprobantePlantillaId6 As Object = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString)
                CheckFieldsHeaderComPagTras(m_BookName6, CInt(ComprobantePlantillaId6))

                query = String.Format(String.Format("SELECT CVE_DOC FROM dbCONF_BLOQ WHERE (DES_BLOQ = '{0}') AND (ESTATUS = 'A');", m_BookName5), "")
                Dim ComprobantePlantillaId5 As Object = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString)
                CheckFieldsHeaderComPagRet(m_BookName5, CInt(ComprobantePlantillaId5))
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Ensures the payment header table has a Version column and the template has a matching
        ''' field definition. The schema is read first, so the ALTER adds only columns it lacks. A
        ''' definition is written only when none was found for this name and template.
        ''' </summary>
        Private Function CheckFieldsHeaderComPagPag(BookName As String, TemplateId As Integer) As Integer
            Dim dtHeaderSchema As DataTable = GetHeaderTableSchema(BookName)
            Dim query As String
            Dim CVE_DOCGeneral As Integer
            Dim DatoGen As String
            Dim Binding_Field_Script As String
            Dim DatoDoc As String
            Dim BuildingScript As String = ""

            'Obtener Version del Gestor de Base de Datos
            query = "SELECT CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
            ' The default is kept when reading the server version fails, because any error in that
            ' query is swallowed.
            Dim ServerVersion As String = "9.02"

            Try
                ServerVersion = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString, 9999)
            Catch
            End Try

            ' All work is skipped when the schema cannot be read, has no columns, or the template
            ' id is not positive; in those cases no column is added and no definition is written.
            If Not dtHeaderSchema Is Nothing Then
                If dtHeaderSchema.Columns.Count > 0 Then
                    If TemplateId > 0 Then
                        CVE_DOCGeneral = 0

                        'Campos Generales 
                        'Campo Version
                        DatoGen = "Version"
                        Binding_Field_Script = "[" & DatoGen & "] NVARCHAR(100)"
                        DatoDoc = "Version del Pago"
                        ' BuildingScript collects column definitions separated by commas, so one
                        ' ALTER TABLE ... ADD can add several columns. Here it holds at most the
                        ' Version column.
                        If Not dtHeaderSchema.Columns.Contains(DatoGen) Then
                            BuildingScript &= IIf(BuildingScript.Trim = "", Binding_Field_Script, ", " & Binding_Field_Script)
                        End If
                        Dim DocGen As New CLS_DOC_GRL01 With {.Nombre = DatoGen, .Cve_Doc = TemplateId}
                        ' An existing definition is looked up by name and template. The first
                        ' match is reused, and a fresh object is used when there is none.
                        Dim DocGenList() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(DocGen)
                        If DocGenList Is Nothing OrElse DocGenList.Length = 0 Then
                            DocGen = New CLS_DOC_GRL01
                        Else
                            DocGen = DocGenList(0)
                        End If
                        ' These values are set even on a reused definition, but it is written only
                        ' through Insert below when Id_Dato01 is 0; an existing definition is not
                        ' saved here.
                        With DocGen
                            .C_Dato = 0
                            .Cmp_Binding = ""
                            .Coord_X = 5
                            .Coord_Y = 440
                            .Cve_Doc = TemplateId
                            .Dato_Gen = DatoGen
                            .O_Dato = "0"
                            .Documentacion = DatoDoc
                            .F_Obs = "0"
                            .Idx_Tab = 4
                            .Llave = "No"
                            .Longitud = 100
                            .Nombre = DatoGen
                            .Oculto = "No"
                            .Plantilla = TemplateId
                            .Rel_Def = "0"
                            .Tab_Bng = 0
                            .Tipo_Sec = "E"
                            .Width = 200
                            .ActualizaChecka = "Si"
                            .Nom_Col = DatoGen
                            ' The column is added only when the definition is new. The ALTER uses
                            ' the script built from the schema check above, so a column that
                            ' already exists is not added again.
                            If .Id_Dato01 = 0 Then

                                Try
                                    If Not String.IsNullOrWhiteSpace(BuildingScript) Then
                                        ' The header table name is resolved through this object's
                                        ' ConnectionString, while the ALTER itself runs on
                                        ' CONFIG.SystemConnectionString. A failure is rethrown
                                        ' with the full script text included.
                                        Dim Mae As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                                        Dim DOC_HeadTable As String = Mae.GetHeaderTableName(BookName)
                                        query = String.Format("ALTER TABLE {0} ADD {1}", DOC_HeadTable, BuildingScript)
                                        SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString, 9999)
                                    End If
                                Catch ex As Exception
                                    Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", query, vbCrLf, ex.Message))
                                End Try
                                ' The definition is inserted only after the column was added or
                                ' found already present. If the ALTER fails, neither is written,
                                ' and the next run tries both again.
                                .Insert()
                            End If
                        End With
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Same pattern as CheckFieldsHeaderComPagPag, for the related-document header table and
        ''' the ObjetoImpDR column. The definition is placed at a different Y coordinate.
        ''' </summary>
        Private Function CheckFieldsHeaderComPagDocRel(BookName As String, TemplateId As Integer) As Integer
            Dim dtHeaderSchema As DataTable = GetHeaderTableSchema(BookName)
            Dim query As String
            Dim CVE_DOCGeneral As Integer
            Dim DatoGen As String
            Dim Binding_Field_Script As String
            Dim DatoDoc As String
            Dim BuildingScript As String = ""

            'Obtener Version del Gestor de Base de Datos
            query = "SELECT CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
            Dim ServerVersion As String = "9.02"

            Try
                ServerVersion = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString, 9999)
            Catch
            End Try

            Dim Template As New CLS_Template
            ' When the template has no last letter, "A" is used as the starting point before
            ' moving to the next one.
            Dim letter As String = Template.GetLastLetter(TemplateId)
            If String.IsNullOrEmpty(letter) Then letter = "A"
            letter = GetNextLetter(letter)


            Dim ConfigInfo As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().GetGeneralConfig()

            If Not dtHeaderSchema Is Nothing Then
                If dtHeaderSchema.Columns.Count > 0 Then
                    If TemplateId > 0 Then
                        CVE_DOCGeneral = 0

                        'Campos Generales 
                        'Campo ObjetoImp
                        DatoGen = "ObjetoImpDR"
                        Binding_Field_Script = "[" & DatoGen & "] nvarchar(100)"
                        DatoDoc = "Si el pago del documento relacionado es objeto o no de impuesto"
                        ' The column is queued only when the schema lacks it, so an existing
                        ' ObjetoImpDR column produces an empty script and the ALTER is skipped.
                        If Not dtHeaderSchema.Columns.Contains(DatoGen) Then
                            BuildingScript &= IIf(BuildingScript.Trim = "", Binding_Field_Script, ", " & Binding_Field_Script)
                        End If
                        Dim DocGen As New CLS_DOC_GRL01 With {.Nombre = DatoGen, .Cve_Doc = TemplateId}
                        Dim DocGenList() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(DocGen)
                        If DocGenList Is Nothing OrElse DocGenList.Length = 0 Then
                            DocGen = New CLS_DOC_GRL01
                        Else
                            DocGen = DocGenList(0)
                        End If
                        With DocGen
                            .C_Dato = 0
                            .Cmp_Binding = ""
                            .Coord_X = 5
                            .Coord_Y = 240
                            .Cve_Doc = TemplateId
                            .Dato_Gen = DatoGen
                            .O_Dato = "0"
                            .Documentacion = DatoDoc
                            .F_Obs = "0"
                            .Idx_Tab = 4
                            .Llave = "No"
                            .Longitud = 100
                            .Nombre = DatoGen
                            .Oculto = "No"
                            .Plantilla = TemplateId
                            .Rel_Def = "0"
                            .Tab_Bng = 0
                            .Tipo_Sec = "E"
                            .Width = 200
                            .ActualizaChecka = "Si"
                            .Nom_Col = DatoGen
                            ' A definition found by SimpleHelp_FindBy is left unsaved here. Only a
                            ' new one causes the ALTER and the Insert, and a failed ALTER throws
                            ' before Insert runs.
                            If .Id_Dato01 = 0 Then

                                Try
                                    If Not String.IsNullOrWhiteSpace(BuildingScript) Then
                                        Dim Mae As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                                        Dim DOC_HeadTable As String = Mae.GetHeaderTableName(BookName)
                                        query = String.Format("ALTER TABLE {0} ADD {1}", DOC_HeadTable, BuildingScript)
                                        SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString, 9999)
                                    End If
                                Catch ex As Exception
                                    Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", query, vbCrLf, ex.Message))
                                End Try
                                .Insert()
                            End If
                        End With
                    End If
                End If
            End If

        End Function

    End Class
End Namespace
