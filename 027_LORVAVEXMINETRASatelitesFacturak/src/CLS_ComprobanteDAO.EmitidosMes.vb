Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject
#Region "Funciones Propias"
    Public Function GetComprobantesEmitidosTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal BaseDatos As String) As DataTable
        Try
            Dim Maestrade As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Maestrade.ConnectionString = ConnectionString
            Dim mae As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = Maestrade
            Dim EgresoTable As String = mae.GetHeaderTableName(BaseDocumentType.Egreso)
            Dim NDTable As String = mae.GetHeaderTableName(BaseDocumentType.NotaCredito)

            Dim CreditNotesParts As String = New CLS_SerieBAL().GetSeriesNotasCreditoQueryPart
            Dim ClauseNC As String = String.Format("AND (c.serie IS NULL OR rn.serie IS NULL OR rn.stmp_id = '{0}')", CreditNotesParts)
            Dim SucursalField As String = mae.GetHeaderTableName(BaseDocumentType.Sucursal)

            Dim ClauseCancelados As String = String.Empty
            Dim SerieField_ As String = mae.GetHeaderTableName(BaseDocumentType.Serie)
            If Not String.IsNullOrEmpty(SerieField_) Then
                Dim usesBAL As New CLS_UserSerieBAL
                Dim validateUserSerie As Boolean = usesBAL.GetUserSerie(gUsuario.Login).Count > 0
                If validateUserSerie Then
                    ClauseCancelados = String.Format("AND c.{0} IN (SELECT id_serie FROM CFD_SERIEUSER su inner join  CFD_USER u on u.ID=su.id_user where u.mUser='{1}')", SerieField_, Replace(gUsuario.Login, "'", "''"))
                End If
            End If

            Dim Where As String = BaseDocumentType.Ingreso & Format(Anio, "00") & Format(Mes, "00")
            Where = String.Format("({0})", BaseDocumentType.Ingreso, Where)
            Dim query As String = String.Format("SELECT DISTINCT STMP_ID FROM {0} GROUP BY stmp_id", Where)

            Dim LstTb As DataTable = ExecuteDatatable(query, Nothing, Nothing)
            query = String.Empty
            Dim totalTables As Integer = LstTb.Rows.Count

            Dim tableIndex As Integer = 1
            Dim head As String = mae.GetHeaderTableName(BaseDocumentType.Ingreso)
            Dim theads As String = String.Empty
            Dim checkQuery As String = String.Empty
            Dim theadsFrom As String = String.Empty

            For Each r As DataRow In LstTb.Rows
                Where = mae.GetHeaderTableName(CInt(r("STMP_ID")))
                If String.IsNullOrEmpty(theads) Then
                    theads = String.Format("{0}.year", Where)
                    theadsFrom = Where
                    checkQuery = String.Format("SELECT (SELECT COUNT(*) FROM {0})", Where)
                Else
                    checkQuery = String.Format("{0} + (SELECT COUNT(*) FROM {1})", checkQuery, Where)
                    theads = String.Format("{0} + {1}.year", theads, Where)
                    theadsFrom = String.Format("{0}, {1}", theadsFrom, Where)
                End If
            Next
            If Not String.IsNullOrEmpty(checkQuery) Then
                Dim checkTable As DataTable = SqlHelper.ExecuteDatatable(checkQuery & " AS id1", ConnectionString)
                If checkTable Is Nothing OrElse checkTable.Rows.Count <= 0 OrElse CInt(checkTable.Rows(0)("id1")) <= 0 Then
                    Return Nothing
                End If
            End If
            query = "SELECT T.t, T.ssc, count(*) AS id1, T.accounter_id FROM (SELECT 'TOTAL' AS t, " & theads & " AS ssc, '' AS accounter_id FROM " & theadsFrom & " WHERE (month = " & Mes & " AND year = " & Anio & ") OR (month = " & Mes & " AND year = " & Anio & ") "
            Dim tipo As String = "INGRESO"
            For Each r As DataRow In LstTb.Rows
                Where = mae.GetHeaderTableName(CInt(r("STMP_ID")))
                If Not String.IsNullOrEmpty(Where) Then
                    If Where = head Then
                        query &= String.Format("UNION ALL SELECT '{1}' AS t, c.serie AS ssc, c.accounter_id FROM {0} c WHERE 1 = 1 {2} ", Where, tipo, ClauseCancelados)
                    Else
                        query &= String.Format("UNION ALL SELECT 'EGRESO' AS t, c.serie AS ssc, c.accounter_id FROM " & BaseDatos & ".{0} c LEFT JOIN {1} rn ON c.id = rn.id_comprobante_nc LEFT JOIN {2} e ON e.id = c.id WHERE 1 = 1 " & ClauseNC & " {3} ", Where, NDTable, EgresoTable, ClauseCancelados)
                    End If
                    tableIndex += 1
                End If
            Next
            query &= ") AS T" & vbCrLf
            query &= "GROUP BY T.t,T.ssc,T.accounter_id;"
            Return ExecuteDatatable(query, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetComprobantesEmitidosTable(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Dim query As String
        Try
            Dim maestro As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            maestro.ConnectionString = ConnectionString

            Dim ClauseCancelados As String = String.Empty
            Dim SerieField As String = maestro.GetHeaderTableName(BaseDocumentType.Serie)
            If Not String.IsNullOrEmpty(SerieField) Then
                Dim usesBAL As New CLS_UserSerieBAL
                Dim validateUserSerie As Boolean = usesBAL.GetUserSerie(gUsuario.Login).Count > 0
                If validateUserSerie Then
                    ClauseCancelados = String.Format(" AND c.{0} IN (SELECT id_serie FROM CFD_SERIEUSER su inner join  CFD_USER u on u.ID=su.id_user where u.mUser='{1}')", SerieField, Replace(gUsuario.Login, "'", "''"))
                End If
            End If

            Dim Where As String = BaseDocumentType.Ingreso & Format(Anio, "00") & Format(Mes, "00")
            Where = String.Format("({0})", BaseDocumentType.Ingreso, Where)
            query = String.Format("SELECT DISTINCT STMP_ID FROM {0} GROUP BY stmp_id", Where)
            Dim LstTb As DataTable = ExecuteDatatable(query, Nothing, Nothing)
            query = String.Empty
            Dim totalTables As Integer = LstTb.Rows.Count
            Dim tableIndex As Integer = 1
            Dim head = maestro.GetHeaderTableName(BaseDocumentType.Ingreso)
            For Each r As DataRow In LstTb.Rows
                Where = maestro.GetHeaderTableName(CInt(r("STMP_ID")))
                If Not String.IsNullOrEmpty(Where) Then
                    query &= String.Format("SELECT '{0}' AS t, COUNT(*) AS id1, c.accounter_id FROM {0} c WHERE c.year = {1} AND c.month = {2} {3} GROUP BY c.accounter_id", Where, Anio.ToString(), Mes.ToString(), ClauseCancelados)
                    query = query & IIf(totalTables > tableIndex, String.Format(" UNION ALL {0}", vbCrLf), String.Empty)
                End If
                tableIndex += 1
            Next
            Return ExecuteDatatable(query, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetComprobantesEmitidosWithOperationTable(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String) As DataTable
        Dim query As String
        Try
            Dim maestro As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            maestro.ConnectionString = ConnectionString

            Dim ClauseSucursal As String = String.Empty
            Dim SucursalField As String = maestro.GetHeaderTableName(BaseDocumentType.Sucursal)
            If Not String.IsNullOrEmpty(SucursalField) Then
                Dim osadBAL As New CLS_UserSucursalBAL
                Dim validateSucursal As Boolean = osadBAL.GetUserSucursal(gUsuario.Login).Count > 0
                If validateSucursal Then
                    ClauseSucursal = String.Format(" AND {0} IN (SELECT s.ID FROM CFD_SUCURSAL s Inner Join CFD_SUCURSALUSER su on su.id_sucursal=s.id Inner Join CFD_USER us on us.ID=su.id_user  WHERE us.mUser='{1}')", SucursalField, Replace(gUsuario.Login, "'", "''"))
                End If
            End If

            Dim ClauseCancelados As String = String.Empty
            Dim SerieField As String = maestro.GetHeaderTableName(BaseDocumentType.Serie)
            If Not String.IsNullOrEmpty(SerieField) Then
                Dim usesBAL As New CLS_UserSerieBAL
                Dim validateUserSerie As Boolean = usesBAL.GetUserSerie(gUsuario.Login).Count > 0
                If validateUserSerie Then
                    ClauseCancelados = String.Format("AND c.{0} IN (SELECT id_serie FROM CFD_SERIEUSER su inner join  CFD_USER u on u.ID=su.id_user where u.mUser='{1}')", SerieField, Replace(gUsuario.Login, "'", "''"))
                End If
            End If

            Dim Where As String = BaseDocumentType.Ingreso & Format(Anio, "00") & Format(Mes, "00")
            Where = String.Format("({0})", BaseDocumentType.Ingreso, Where)
            query = String.Format("SELECT DISTINCT STMP_ID FROM {0} GROUP BY stmp_id", Where)
            Dim LstTb As DataTable = ExecuteDatatable(query, Nothing, Nothing)
            query = String.Empty
            Dim totalTables As Integer = LstTb.Rows.Count
            Dim tableIndex As Integer = 1
            Dim theads As String = String.Empty
            Dim theadsFrom As String = String.Empty
            For Each r As DataRow In LstTb.Rows
                Where = maestro.GetHeaderTableName(CInt(r("STMP_ID")))
                If String.IsNullOrEmpty(theads) Then
                    theads = String.Format("{0}.year", Where)
                    theadsFrom = Where
                Else
                    theads = String.Format("{0} + {1}.year", theads, Where)
                    theadsFrom = String.Format("{0}, {1}", theadsFrom, Where)
                End If

            Next
            query = "SELECT T.t, T.ssc, count(*) AS id1, T.accounter_id FROM (SELECT " & FieldOperation & " AS t, " & theads & " AS ssc, '' AS accounter_id FROM " & theadsFrom & " WHERE (month = " & Mes & " AND year = " & Anio & ClauseSucursal & ") OR ( month = " & Mes & " AND year = " & Anio & ClauseSucursal & ") "
            Dim tipo As String = "EMITIDO"
            For Each r As DataRow In LstTb.Rows
                Where = maestro.GetHeaderTableName(CInt(r("STMP_ID")))
                query &= String.Format("UNION ALL SELECT '{1}' AS t, c.id AS ssc, c.accounter_id FROM {0} c WHERE c.id IS NOT NULL {2}", Where, tipo, ClauseCancelados)
                query = query & IIf(totalTables > tableIndex, String.Format(" {0}", vbCrLf), String.Empty)
                tableIndex += 1
            Next
            query &= ") AS T" & vbCrLf
            query &= "GROUP BY T.t,T.ssc,T.accounter_id;"
            Return ExecuteDatatable(query, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesEmitidosWithOperationTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String, ByVal CamposSimples As String, ByVal BaseDatos As String) As DataTable
        Dim query As String
        Try
            Dim maestrade As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            maestrade.ConnectionString = ConnectionString
            Dim mae As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = maestrade

            Dim EgresoTable As String = mae.GetHeaderTableName(BaseDocumentType.Egreso)
            Dim NDTable As String = mae.GetHeaderTableName(BaseDocumentType.NotaCredito)

            Dim CreditNotesParts As String = New CLS_SerieBAL().GetSeriesNotasCreditoQueryPart
            Dim ClauseNC As String = String.Format("AND (c.serie IS NULL OR rn.serie IS NULL OR rn.stmp_id = '{0}')", CreditNotesParts)

            Dim ClauseSucursal As String = String.Empty
            Dim SucursalField As String = mae.GetHeaderTableName(BaseDocumentType.Sucursal)
            If Not String.IsNullOrEmpty(SucursalField) Then
                Dim osadBAL As New CLS_UserSucursalBAL
                Dim validateSucursal As Boolean = osadBAL.GetUserSucursal(gUsuario.Login).Count > 0
                If validateSucursal Then
                    ClauseSucursal = String.Format(" AND c.{0} IN (SELECT s.ID FROM CFD_SUCURSAL s Inner Join CFD_SUCURSALUSER su on su.id_sucursal=s.id Inner Join CFD_USER us on us.ID=su.id_user  WHERE us.mUser='{1}')", SucursalField, Replace(gUsuario.Login, "'", "''"))
                End If
            End If

            Dim ClauseCancelados As String = String.Empty
            Dim SerieField_ As String = mae.GetHeaderTableName(BaseDocumentType.Serie)
            If Not String.IsNullOrEmpty(SerieField_) Then
                Dim usesBAL As New CLS_UserSerieBAL
                Dim validateUserSerie As Boolean = usesBAL.GetUserSerie(gUsuario.Login).Count > 0
                If validateUserSerie Then
                    ClauseCancelados = String.Format("AND c.{0} IN (SELECT id_serie FROM CFD_SERIEUSER su inner join  CFD_USER u on u.ID=su.id_user where u.mUser='{1}')", SerieField_, Replace(gUsuario.Login, "'", "''"))
                End If
            End If

            Dim Where As String = BaseDocumentType.Ingreso & Format(Anio, "00") & Format(Mes, "00")
            Where = String.Format("({0})", BaseDocumentType.Ingreso, Where)
            query = String.Format("SELECT DISTINCT STMP_ID FROM {0} GROUP BY stmp_id", Where)

            Dim LstTb As DataTable = ExecuteDatatable(query, Nothing, Nothing)
            query = String.Empty
            Dim totalTables As Integer = LstTb.Rows.Count
            Dim tableIndex As Integer = 1
            Dim head As String = mae.GetHeaderTableName(BaseDocumentType.Ingreso)

            Dim theads As String = String.Empty
            Dim theadsFrom As String = String.Empty
            For Each r As DataRow In LstTb.Rows
                Where = mae.GetHeaderTableName(CInt(r("STMP_ID")))
                If String.IsNullOrEmpty(theads) Then
                    theads = String.Format("{0}.year", Where)
                    theadsFrom = Where
                Else
                    theads = String.Format("{0} + {1}.year", theads, Where)
                    theadsFrom = String.Format("{0}, {1}", theadsFrom, Where)
                End If
            Next

            query = "SELECT T.t, T.ssc, count(*) AS id1, T.accounter_id FROM (SELECT DISTINCT " & FieldOperation & " AS t, " & theads & " AS ssc, '' AS accounter_id FROM " & theadsFrom & " WHERE (month = " & Mes & " AND year = " & Anio & ClauseSucursal & ") OR (month = " & Mes & " AND year = " & Anio & ClauseSucursal & ") "
            Dim tipo As String = "INGRESO"
            For Each r As DataRow In LstTb.Rows
                Where = mae.GetHeaderTableName(CInt(r("STMP_ID")))
                If Not String.IsNullOrEmpty(Where) Then
                    If Where = head Then
                        query &= String.Format("UNION ALL SELECT '{1}' AS t, c.serie AS ssc, c.accounter_id FROM {0} c WHERE c.serie IS NOT NULL {2} ", Where, tipo, ClauseCancelados)
                    Else
                        query &= String.Format("UNION ALL SELECT 'EGRESO' AS t, c.serie AS ssc, c.accounter_id FROM " & BaseDatos & ".{0} c LEFT JOIN {1} rn ON c.id = rn.id_comprobante_nc LEFT JOIN {2} e ON e.id = c.id WHERE c.serie IS NOT NULL " & ClauseNC & " {3} ", Where, NDTable, EgresoTable, ClauseCancelados)
                    End If
                    tableIndex += 1
                End If
            Next

            query &= ") AS T" & vbCrLf
            query &= "GROUP BY T.t,T.ssc,T.accounter_id;"
            Return ExecuteDatatable(query, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetComprobantesEmitidosTableSS(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Dim query As String
        Try
            Dim maestro As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            maestro.ConnectionString = ConnectionString
            Dim validateSucursal As Boolean = False
            Dim SucursalField As String = maestro.GetHeaderTableName(BaseDocumentType.Sucursal)
            If Not String.IsNullOrEmpty(SucursalField) Then
                Dim osadBAL As New CLS_UserSucursalBAL
                If osadBAL.GetUserSucursal(gUsuario.Login).Count > 0 Then
                    validateSucursal = True
                End If
            End If


            Dim validateUserSerie As Boolean = False
            Dim SerieField As String = maestro.GetHeaderTableName(BaseDocumentType.Serie)
            If Not String.IsNullOrEmpty(SerieField) Then
                Dim usesBAL As New CLS_UserSerieBAL
                If usesBAL.GetUserSerie(gUsuario.Login).Count > 0 Then
                    validateUserSerie = True
                End If
            End If
            Dim anios As String = Format(Anio, "00")
            Dim meses As String = Format(Mes, "00")
            Dim Where As String = BaseDocumentType.Ingreso & anios & meses
            Where = String.Format("({0})", BaseDocumentType.Ingreso, Where)
            query = String.Format("SELECT DISTINCT STMP_ID FROM {0} GROUP BY stmp_id", Where)
            Dim LstTb As DataTable = ExecuteDatatable(query, Nothing, Nothing)
            query = String.Empty
            Dim usr As String = "''"
            Dim totalTables As Integer = LstTb.Rows.Count

            Dim tableIndex As Integer = 1
            Dim tables As String = String.Empty
            Dim sucursalCol As String = If(validateSucursal, ", " & SucursalField, String.Empty)

            For Each r As DataRow In LstTb.Rows
                Dim inventoryId As Integer = CInt(r("STMP_ID"))
                Where = maestro.GetHeaderTableName(inventoryId)
                If tables = String.Empty Then
                    tables = String.Format("SELECT year, month{1} FROM {0}", Where, sucursalCol)
                Else
                    tables = String.Format("{0} UNION ALL SELECT year, month{2} FROM {1}", tables, Where, sucursalCol)
                End If
            Next
            query = "SELECT T.t, T.ssc, count(*) AS id1, T.accounter_id FROM ("
            query &= "SELECT 'TOTAL' AS t, "
            query &= "'' AS ssc, "
            query &= "'' AS accounter_id "
            query &= "FROM ("
            query &= "SELECT Y.year, Y.month" & If(validateSucursal, ", Y." & SucursalField, String.Empty) & " "
            query &= "FROM "
            query &= "("
            query &= tables
            query &= ") AS Y"
            query &= vbCrLf
            query &= " "
            query &= ") AS Z "
            query &= "WHERE "
            query &= "(("
            query &= "("
            query &= "Z.year IS NOT NULL "
            If validateSucursal Then
                query = query & "AND Z.month = " & Mes & " AND year = " & Anio & String.Format(" AND {0} IN (SELECT s.ID FROM CFD_SUCURSAL s Inner Join CFD_SUCURSALUSER su on su.id_sucursal=s.id Inner Join CFD_USER us on us.ID=su.id_user  WHERE us.mUser='{1}')", SucursalField, Replace(gUsuario.Login, "'", "''")) & ")"
            Else
                query = query & "AND Z.month = " & Mes & " AND year = " & Anio & ")"
            End If
            query &= " OR "
            query &= "("
            If validateSucursal Then
                query = query & "Z.year IS NOT NULL AND Z.month = " & Mes & " AND year = " & Anio & String.Format(" AND {0} IN (SELECT s.ID FROM CFD_SUCURSAL s Inner Join CFD_SUCURSALUSER su on su.id_sucursal=s.id Inner Join CFD_USER us on us.ID=su.id_user  WHERE us.mUser='{1}')", SucursalField, Replace(gUsuario.Login, "'", "''")) & ")"
            Else
                query = query & "Z.year IS NOT NULL AND Z.month = " & Mes & " AND year = " & Anio & ")"
            End If
            query &= ")"
            query &= vbCrLf
            query &= " "
            query &= ")"
            query &= " GROUP BY Z.year, Z.month"
            query &= " "
            For Each r As DataRow In LstTb.Rows
                Dim inventoryId As Integer = CInt(r("STMP_ID"))
                Where = maestro.GetHeaderTableName(inventoryId)
                Dim tipo As String = "EMITIDO"
                If validateUserSerie Then
                    query &= String.Format("UNION ALL SELECT '{1}' AS t, 'slim.' + CAST({0}.id AS VARCHAR(100)) AS ssc, 'asign.' + {0}.accounter_id AS accounter_id FROM {0} WHERE {0}.id IS NOT NULL AND {0}.{2} IN (SELECT id_serie FROM CFD_SERIEUSER su INNER JOIN CFD_USER u on u.id=su.id_user where u.mUser='{3}') ", Where, tipo, SerieField, Replace(gUsuario.Login, "'", "''"))
                Else
                    query &= String.Format("UNION ALL SELECT '{1}' AS t, 'slim.' + CAST({0}.id AS VARCHAR(100)) AS ssc, 'asign.' + {0}.accounter_id AS accounter_id FROM {0} WHERE {0}.id IS NOT NULL ", Where, tipo)
                End If
                query = query & IIf(totalTables > tableIndex, String.Format("{0}", vbCrLf, usr), String.Empty)
                tableIndex += 1
            Next
            query &= ") AS T" & vbCrLf
            query &= "GROUP BY T.t,T.ssc,T.accounter_id;"

            Dim tableful As DataTable
            Try
                tableful = ExecuteDatatable(query, Nothing, Nothing)
            Catch
                Throw
            End Try
            Return tableful
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region
End Class
