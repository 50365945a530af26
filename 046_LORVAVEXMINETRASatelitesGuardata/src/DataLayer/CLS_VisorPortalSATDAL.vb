' Reads and writes one record type, with year, period, counts and tax amounts, kept in a table
' whose name is looked up from the book name "VisorIngresoPortalSAT". Inserts and updates hand a
' list of column/value pairs, built by FieldValuesHeader, to the book helpers in Functions.
' Lookups, searches and deletes build SQL text and run it through SqlHelper against
' ConnectionString. Every row read is turned into an entity by GetEntityObject(Row). A delete
' negates NUM_DOC, and the list queries keep only rows with NUM_DOC > 0, so deleted rows drop out
' of them.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace DataLayer
Public Class CLS_VisorPortalSATDAL

#Region "Constantes"

    ''' <summary>
    ''' Key passed to the book helpers and to CLS_MAESTRA to resolve the header table, so every
    ''' method here works on the table this name maps to.
    ''' </summary>
    Public Const BookName As String = "VisorIngresoPortalSAT"

#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Used by the SqlHelper calls only. Insert and Update do not pass it on.
    ''' </summary>
    Public Property ConnectionString As String

#End Region

    ''' <summary>
    ''' Takes the system connection string from the global configuration only when that
    ''' configuration exists and its string is non-empty. Otherwise ConnectionString stays Nothing
    ''' and must be set before any query method is called.
    ''' </summary>
    Public Sub New()
        If PROCNASA.[GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

#Region "Public Functions"

    ''' <summary>
    ''' The return value is whatever InsertinBook returns for the field list. Any failure is
    ''' rethrown as a new exception carrying only the failing method's name and the original
    ''' message.
    ''' </summary>
    Public Function Insert(EntityInfo As EntityObjects.CLS_VisorPortalSATInfo) As Integer
        Try
            Return Functions.InsertinBook(BookName, FieldValuesHeader(EntityInfo))
        Catch ex As Exception
            Throw New Exception(String.Format("Error en {0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Each column is read through ToString and then converted with CInt or CDbl. A DBNull or
    ''' non-numeric value in a numeric column makes the conversion throw, and that error is
    ''' rewrapped with the method name. PERIODO is trimmed of padding.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As EntityObjects.CLS_VisorPortalSATInfo
        Try
            If Row Is Nothing Then Throw New Exception("Sin datos para llenar el objeto entidad")

            Dim entity As New EntityObjects.CLS_VisorPortalSATInfo
            With entity
                .Id = CInt(Row("NUM_DOC").ToString)                          ' "NUM_DOC"
                .Ejercicio = CInt(Row("EJERCICIO").ToString)                 ' "EJERCICIO"
                .Periodo = Row("PERIODO").ToString.Trim                      ' "PERIODO"
                .Vigentes = CInt(Row("VIGENTES").ToString)                   ' "VIGENTES"
                .Cancelados = CInt(Row("CANCELADOS").ToString)               ' "CANCELADOS"
                .Total = CInt(Row("TOTAL").ToString)                         ' "TOTAL"
                .Subtotal = CDbl(Row("SUBTOTAL").ToString)                   ' "SUBTOTAL"
                .Descuento = CDbl(Row("DESCUENTO").ToString)                 ' "DESCUENTO"
                .Retenido_ISR = CDbl(Row("RET_ISR").ToString)                ' "RET_ISR"
                .Retenido_IVA = CDbl(Row("RET_IVA").ToString)                ' "RET_IVA"
                .Retenido_IEPS = CDbl(Row("RET_IEPS").ToString)              ' "RET_IEPS"
                .Retenido_Total = CDbl(Row("RET_TOTAL").ToString)            ' "RET_TOTAL"
                .Traslado_IVA = CDbl(Row("TRAS_IVA").ToString)               ' "TRAS_IVA"
                .Traslado_IEPS = CDbl(Row("TRAS_IEPS").ToString)             ' "TRAS_IEPS"
                .Traslado_Total = CDbl(Row("TRAS_TOTAL").ToString)           ' "TRAS_TOTAL"
            End With
            Return entity
        Catch ex As Exception
            Throw New Exception(String.Format("Error en {0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Only the first matching row is used. When no row has NUM_DOC equal to Id, the method returns
    ''' Nothing instead of throwing. Unlike the list queries, this lookup does not filter on NUM_DOC
    ''' &gt; 0.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_VisorPortalSATInfo
        Try
            Dim sSql As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1}", GetTableName(), Id)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, Me.ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return GetEntityObject(dt.Rows(0))
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error en {0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
        Return Nothing
    End Function

    Public Function GetSimpleHelpTable() As DataTable
        Try
            ' Placeholder {0} is the table and {1} to {15} are the fifteen column names, in the
            ' same order GetEntityObject reads them. The NUM_DOC > 0 filter leaves out deleted
            ' rows.
            Dim sqlHelp As String = String.Format("SELECT {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13}, {14}, {15} FROM {0} WHERE NUM_DOC > 0", GetTableName(), "NUM_DOC", "EJERCICIO", "PERIODO", "VIGENTES", "CANCELADOS", "TOTAL", "SUBTOTAL", "DESCUENTO", "RET_ISR", "RET_IVA", "RET_IEPS", "RET_TOTAL", "TRAS_IVA", "TRAS_IEPS", "TRAS_TOTAL")
            Return SqlHelper.ExecuteDatatable(sqlHelp, Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("Error en {0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds a WHERE clause that starts by excluding deleted rows and adds one equality per
    ''' criterion set in DataInfo, then maps each returned row to an entity. An empty result gives
    ''' an empty list, not Nothing.
    ''' </summary>
    Public Function FindBy(DataInfo As EntityObjects.CLS_VisorPortalSATInfo) As List(Of EntityObjects.CLS_VisorPortalSATInfo)
        Try
            If DataInfo Is Nothing Then Throw New Exception("Sin objeto para buscar")

            Dim strWhere As String = "WHERE NUM_DOC > 0 "
            ' A year of 0 or less adds no filter. The numeric criteria below use >= 0, so a zero
            ' there does filter and only a negative value skips it. For example, with Ejercicio =
            ' 5 and every other number at -1, the clause becomes "WHERE NUM_DOC > 0 AND EJERCICIO
            ' = 5 ".
            If DataInfo.Ejercicio > 0 Then strWhere &= String.Format("AND {0} = {1} ", "EJERCICIO", DataInfo.Ejercicio)
            ' PERIODO is the only text criterion. Single quotes are doubled so that a value such
            ' as O'B stays inside the literal 'O''B'.
            If Not String.IsNullOrEmpty(DataInfo.Periodo) Then strWhere &= String.Format("AND {0} = '{1}' ", "PERIODO", DataInfo.Periodo.Replace("'", "''"))
            If DataInfo.Vigentes >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "VIGENTES", DataInfo.Vigentes)
            If DataInfo.Cancelados >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "CANCELADOS", DataInfo.Cancelados)
            If DataInfo.Total >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "TOTAL", DataInfo.Total)
            If DataInfo.Subtotal >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "SUBTOTAL", DataInfo.Subtotal)
            If DataInfo.Descuento >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "DESCUENTO", DataInfo.Descuento)
            If DataInfo.Retenido_ISR >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "RET_ISR", DataInfo.Retenido_ISR)
            If DataInfo.Retenido_IVA >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "RET_IVA", DataInfo.Retenido_IVA)
            If DataInfo.Retenido_IEPS >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "RET_IEPS", DataInfo.Retenido_IEPS)
            If DataInfo.Retenido_Total >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "RET_TOTAL", DataInfo.Retenido_Total)
            If DataInfo.Traslado_IVA >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "TRAS_IVA", DataInfo.Traslado_IVA)
            If DataInfo.Traslado_IEPS >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "TRAS_IEPS", DataInfo.Traslado_IEPS)
            If DataInfo.Traslado_Total >= 0 Then strWhere &= String.Format("AND {0} = {1} ", "TRAS_TOTAL", DataInfo.Traslado_Total)

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} {1}", GetTableName(), strWhere), Me.ConnectionString)
            Dim lst As New List(Of EntityObjects.CLS_VisorPortalSATInfo)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    lst.Add(GetEntityObject(row))
                Next
            End If
            Return lst
        Catch ex As Exception
            Throw New Exception(String.Format("Error en {0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

    Public Function Update(EntityInfo As EntityObjects.CLS_VisorPortalSATInfo) As String
        Try
            ' Id is widened to Long as the record key. The helper's result is returned as a
            ' string.
            Return CStr(Functions.UpdateinBook(BookName, FieldValuesHeader(EntityInfo), Nothing, CLng(EntityInfo.Id)))
        Catch ex As Exception
            Throw New Exception(String.Format("Error en {0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Marks a record deleted by negating its key instead of removing the row: NUM_DOC 7 becomes
    ''' -7. After that, FindBy and GetSimpleHelpTable skip the row, and GetEntityObject(7) no longer
    ''' finds it. The method returns True when at least one row was changed.
    ''' </summary>
    Public Function Delete(Id As Integer) As Boolean
        Try
            Dim sSql As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * (-1) WHERE NUM_DOC = {1}", GetTableName(), Id)
            Return SqlHelper.ExecuteNonQuery(sSql, Me.ConnectionString) > 0
        Catch ex As Exception
            Throw New Exception(String.Format("Error en {0}: {1}", ex.TargetSite.Name, ex.Message))
        End Try
    End Function

#End Region

#Region "Private"

    ''' <summary>
    ''' Creates a CLS_MAESTRA on every call, so each query resolves the table name again from
    ''' BookName.
    ''' </summary>
    Private Function GetTableName() As String
        Return New CLS_MAESTRA().GetHeaderTableName(BookName)
    End Function

    ''' <summary>
    ''' Produces the column/value list used by Insert and Update, tagging each entry as numeric or
    ''' string so the book helpers can format it. NUM_DOC is not included; Update passes the key
    ''' separately.
    ''' </summary>
    Private Function FieldValuesHeader(DataInfo As EntityObjects.CLS_VisorPortalSATInfo) As List(Of CLS_FieldValues)
        Dim lstResult As New List(Of CLS_FieldValues)

        ' Converting a number with CStr never gives an empty string, so these checks let every
        ' numeric field through, zero included. Only PERIODO is left out, and only when it is
        ' Nothing or empty.
        If Not String.IsNullOrEmpty(CStr(DataInfo.Ejercicio)) Then lstResult.Add(New CLS_FieldValues("EJERCICIO", CStr(DataInfo.Ejercicio), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(DataInfo.Periodo) Then lstResult.Add(New CLS_FieldValues("PERIODO", DataInfo.Periodo, ModEnums.FieldType.Cadena))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Vigentes)) Then lstResult.Add(New CLS_FieldValues("VIGENTES", CStr(DataInfo.Vigentes), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Cancelados)) Then lstResult.Add(New CLS_FieldValues("CANCELADOS", CStr(DataInfo.Cancelados), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Total)) Then lstResult.Add(New CLS_FieldValues("TOTAL", CStr(DataInfo.Total), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Subtotal)) Then lstResult.Add(New CLS_FieldValues("SUBTOTAL", CStr(DataInfo.Subtotal), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Descuento)) Then lstResult.Add(New CLS_FieldValues("DESCUENTO", CStr(DataInfo.Descuento), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Retenido_ISR)) Then lstResult.Add(New CLS_FieldValues("RET_ISR", CStr(DataInfo.Retenido_ISR), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Retenido_IVA)) Then lstResult.Add(New CLS_FieldValues("RET_IVA", CStr(DataInfo.Retenido_IVA), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Retenido_IEPS)) Then lstResult.Add(New CLS_FieldValues("RET_IEPS", CStr(DataInfo.Retenido_IEPS), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Retenido_Total)) Then lstResult.Add(New CLS_FieldValues("RET_TOTAL", CStr(DataInfo.Retenido_Total), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Traslado_IVA)) Then lstResult.Add(New CLS_FieldValues("TRAS_IVA", CStr(DataInfo.Traslado_IVA), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Traslado_IEPS)) Then lstResult.Add(New CLS_FieldValues("TRAS_IEPS", CStr(DataInfo.Traslado_IEPS), ModEnums.FieldType.Numerico))
        If Not String.IsNullOrEmpty(CStr(DataInfo.Traslado_Total)) Then lstResult.Add(New CLS_FieldValues("TRAS_TOTAL", CStr(DataInfo.Traslado_Total), ModEnums.FieldType.Numerico))

        Return lstResult
    End Function

#End Region

End Class
End Namespace
