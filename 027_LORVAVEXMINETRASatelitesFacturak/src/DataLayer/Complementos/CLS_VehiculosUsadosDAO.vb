' Writes and reads used vehicle complement records in the book keyed "ComplementoVehiculoUsado".
' Insert and Update turn a CLS_VehiculoUsadoInfo into an ordered list of CLS_FieldValues (column
' name, value, FieldType). They pass that list with the book key to Functions.InsertinBook or
' Functions.UpdateinBook, and Update also passes the entity's Id. The reads assign this DAO's
' ConnectionString to a CLS_MAESTRA to resolve the physical table name, run a SELECT through
' ExecuteDatatable, and map the first matching row with GetEntityFromRow. The same column names
' appear in Insert, Update and GetEntityFromRow, so renaming a column means changing all three.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Framework
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA

Namespace DataLayer.Complementos
Public Class CLS_VehiculosUsadosDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns the book key literal that Insert, Update and the reads also use directly.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return "ComplementoVehiculoUsado"
        End Get
    End Property

    ''' <summary>
    ''' Only delegates to GetTableNameByType.
    ''' </summary>
    Private Function GetTableName() As String
        Dim tableName As String = String.Empty
        tableName = GetTableNameByType()
        Return tableName
    End Function

    ''' <summary>
    ''' Yields an empty string unless [GLOBAL].CONFIG is set and ConnectionString is non-empty; only
    ''' then does it ask CLS_MAESTRA for the header table name.
    ''' </summary>
    Private Function GetTableNameByType() As String
        Dim tableName As String = String.Empty
        If Not [GLOBAL].CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                tableName = maestra.GetHeaderTableName("ComplementoVehiculoUsado")
            End If
        End If
        Return tableName
    End Function

    ''' <summary>
    ''' Inserta un ComplementoVehiculoUsadoInfo
    ''' </summary>
    ''' <param name="ComplementoInfo">Entidad ComplementoVehiculoUsadoInfo a insertar</param>
    ''' <returns>0=No se insertó el registro, otro valor=Se insertó el registro</returns>
    Public Function Insert(ByVal ComplementoInfo As CLS_VehiculoUsadoInfo) As Integer
        Try
            Dim rowAffected As Integer
            ' Each entry pairs a book column with an entity value and a FieldType tag. The Id is
            ' not included, so InsertinBook receives only the data and link columns.
            Dim listaValores As New List(Of CLS_FieldValues)

            With ComplementoInfo
                listaValores.Add(New CLS_FieldValues("version", .Version, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("NumeroSerie", .NumeroSerie, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("Marca", .Marca, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("NumeroMotor", .NumeroMotor, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("ClaveVehicular", .ClaveVehicular, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("Modelo", .Modelo, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("NIV", .NIV, ModEnums.FieldType.IsAlphanumeric))
                ' The two amounts and Valor are tagged IsNumeric, while Modelo and the other
                ' identifying fields are tagged IsAlphanumeric.
                listaValores.Add(New CLS_FieldValues("MontoAdquisicion", .MontoAdquisicion, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("MontoEnajenacion", .MontoEnajenacion, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("Valor", .Valor, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("AduanaNumero", .AduanaNumero, ModEnums.FieldType.IsAlphanumeric))
                ' AduanaFecha is the only field tagged IsDateTime.
                listaValores.Add(New CLS_FieldValues("AduanaFecha", .AduanaFecha, ModEnums.FieldType.IsDateTime))
                listaValores.Add(New CLS_FieldValues("Aduana", .Aduana, ModEnums.FieldType.IsAlphanumeric))
                ' These three link columns tie the complement to its operation. The entity
                ' properties OperacionBookId and OperacionGenericId map to the columns
                ' OperacionLibroId and OperacionGenericoId.
                listaValores.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("OperacionLibroId", .OperacionBookId, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("OperacionGenericoId", .OperacionGenericId, ModEnums.FieldType.IsNumeric))
            End With

            ' The result of InsertinBook is returned unchanged; by the summary above, 0 means
            ' nothing was inserted.
            rowAffected = Functions.InsertinBook("ComplementoVehiculoUsado", listaValores, Nothing)
            Return rowAffected
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Actualiza un ComplementoVehiculoUsadoInfo
    ''' </summary>
    ''' <param name="ComplementoInfo">Entidad ComplementoVehiculoUsadoInfo a actualizar</param>
    ''' <returns>0=No se actualizó el registro, otro valor=Se actualizó el registro</returns>
    Public Function Update(ByVal ComplementoInfo As CLS_VehiculoUsadoInfo) As Integer
        Try
            Dim rowAffected As Integer
            ' Builds the same seventeen entries in the same order as Insert, so a column added to
            ' or removed from one list must be changed in the other as well.
            Dim listaValores As New List(Of CLS_FieldValues)

            With ComplementoInfo
                listaValores.Add(New CLS_FieldValues("version", .Version, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("NumeroSerie", .NumeroSerie, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("Marca", .Marca, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("NumeroMotor", .NumeroMotor, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("ClaveVehicular", .ClaveVehicular, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("Modelo", .Modelo, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("NIV", .NIV, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("MontoAdquisicion", .MontoAdquisicion, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("MontoEnajenacion", .MontoEnajenacion, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("Valor", .Valor, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("AduanaNumero", .AduanaNumero, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("AduanaFecha", .AduanaFecha, ModEnums.FieldType.IsDateTime))
                listaValores.Add(New CLS_FieldValues("Aduana", .Aduana, ModEnums.FieldType.IsAlphanumeric))
                listaValores.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("OperacionLibroId", .OperacionBookId, ModEnums.FieldType.IsNumeric))
                listaValores.Add(New CLS_FieldValues("OperacionGenericoId", .OperacionGenericId, ModEnums.FieldType.IsNumeric))
            End With

            ' ComplementoInfo.Id is passed separately as the record to update, which is why it is
            ' not among the field values. As with Insert, 0 means nothing was changed.
            rowAffected = Functions.UpdateinBook("ComplementoVehiculoUsado", listaValores, Nothing, ComplementoInfo.Id)
            Return rowAffected
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtiene la información de un ComplementoVehiculoUsadoInfo basado en el identificador interno de la operación
    ''' </summary>
    ''' <param name="GenericOperationId">Identificador de la operación</param>
    ''' <returns>Entidad ComplementoVehiculoUsadoInfo</returns>
    Public Function GetComplementoByGenericId(ByVal GenericOperationId As Integer) As CLS_VehiculoUsadoInfo
        Dim tableName As String
        Dim sqlQuery As String
        Dim dtResult As New DataTable
        Dim soDatos As CLS_VehiculoUsadoInfo = Nothing

        Try
            Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            tableName = maestra.GetHeaderTableName("ComplementoVehiculoUsado")
            ' Table T and id 57 give "SELECT * FROM T WHERE OperacionGenericoId = 57". The table
            ' name is not checked for emptiness before the query runs.
            sqlQuery = String.Format("SELECT * FROM {0} WHERE OperacionGenericoId = {1}", tableName, GenericOperationId)
            dtResult = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            ' Exits with the default value Nothing when the query returns no table.
            If dtResult Is Nothing Then Exit Function
            ' Only the first match is used, even when several rows share the generic id.
            If dtResult.Rows.Count > 0 Then
                soDatos = GetEntityFromRow(dtResult.Rows(0))
            End If

            Return soDatos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtiene la información de un ComplementoVehiculoUsadoInfo basado en el identificador interno del ComplementoVehiculoUsado
    ''' </summary>
    ''' <param name="OperationBookId">Identificador del ComplementoVehiculoUsado</param>
    ''' <param name="OperationId">Identificador de la operación</param>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_VehiculoUsadoInfo
        Dim tableName As String
        Dim sqlQuery As String
        Dim dtResult As New DataTable
        Dim soDatos As CLS_VehiculoUsadoInfo = Nothing

        Try
            Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            tableName = maestra.GetHeaderTableName("ComplementoVehiculoUsado")

            ' An empty table name skips the query and leaves soDatos as Nothing.
            If Not String.IsNullOrEmpty(tableName) Then
                ' OperationId fills {1} and OperationBookId fills {2}, the reverse of the
                ' parameter order: a call with (3, 9) produces "OperacionId= 9 AND
                ' OperacionLibroId = 3".
                sqlQuery = String.Format("SELECT * FROM {0} WHERE OperacionId= {1} AND OperacionLibroId = {2}", tableName, OperationId, OperationBookId)
                dtResult = ExecuteDatatable(sqlQuery, Nothing, Nothing)

                If Not dtResult Is Nothing AndAlso dtResult.Rows.Count > 0 Then
                    ' Unlike the list returned by the partial services DAO, this returns a single
                    ' entity built from the first matching row.
                    soDatos = GetEntityFromRow(dtResult.Rows(0))
                End If
            End If

            Return soDatos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Extrae los valores del registro de la consulta y crea un objeto CLS_VehiculoUsadoInfo
    ''' </summary>
    ''' <param name="dRow">Objeto DataRow de donde se tomarán los valores</param>
    ''' <returns>Objeto CLS_VehiculoUsadoInfo</returns>
    Private Function GetEntityFromRow(ByVal dRow As DataRow) As CLS_VehiculoUsadoInfo
        Dim soDatos As CLS_VehiculoUsadoInfo = Nothing

        ' A Nothing row returns Nothing.
        If Not dRow Is Nothing Then
            soDatos = New CLS_VehiculoUsadoInfo

            ' Id, the two amounts, AduanaFecha and the three operation ids are assigned as read,
            ' without the DBNull fallback to 0 that the partial services mapping uses for its ids.
            ' The text columns go through ToString instead.
            soDatos.Id = dRow("CnsctvoInt")
            soDatos.Version = dRow("version").ToString()
            soDatos.NumeroSerie = dRow("NumeroSerie").ToString()
            soDatos.Marca = dRow("Marca").ToString()
            soDatos.Tipo = dRow("Tipo").ToString()
            soDatos.NumeroMotor = dRow("NumeroMotor").ToString()
            soDatos.ClaveVehicular = dRow("ClaveVehicular").ToString()
            soDatos.Modelo = dRow("Modelo").ToString()
            soDatos.NIV = dRow("NIV").ToString()
            soDatos.MontoAdquisicion = dRow("MontoAdquisicion")
            soDatos.MontoEnajenacion = dRow("MontoEnajenacion")
            ' Valor is passed through ToString before assignment, although Insert and Update tag
            ' it IsNumeric like the two amounts above it.
            soDatos.Valor = dRow("Valor").ToString()
            soDatos.AduanaNumero = dRow("AduanaNumero").ToString()
            soDatos.AduanaFecha = dRow("AduanaFecha")
            soDatos.Aduana = dRow("Aduana").ToString()
            soDatos.OperacionId = dRow("OperacionId")
            ' The column OperacionLibroId feeds OperacionBookId and the column OperacionGenericoId
            ' feeds OperacionGenericId, mirroring the write lists.
            soDatos.OperacionBookId = dRow("OperacionLibroId")
            soDatos.OperacionGenericId = dRow("OperacionGenericoId")
        End If

        Return soDatos
    End Function

End Class
End Namespace
