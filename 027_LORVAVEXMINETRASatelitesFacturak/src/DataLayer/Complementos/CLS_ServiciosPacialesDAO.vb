' Reads partial construction service complement records from the book keyed
' "ComplementoServicioParcialConstruccion", whose physical table name comes from
' CLS_MAESTRA.GetHeaderTableName. Both public lookups first assign this DAO's ConnectionString to
' a new CLS_MAESTRA, so it should be set before they are called. Each lookup formats its integer
' ids into a SELECT, runs it through the inherited ExecuteDatatable, and hands rows to
' GetEntityFromRow, which maps the columns onto CLS_ServiciosParcialesInfo. The class only reads;
' it has no insert or update.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Framework
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA

Namespace DataLayer.Complementos
Public Class CLS_ServiciosPacialesDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns the same book key string that the methods pass to GetHeaderTableName, so callers can
    ''' name the book without repeating the literal.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return "ComplementoServicioParcialConstruccion"
        End Get
    End Property

    ''' <summary>
    ''' Only delegates to GetTableNameByType and adds no logic of its own.
    ''' </summary>
    Private Function GetTableName() As String
        Dim tableName As String = String.Empty
        tableName = GetTableNameByType()
        Return tableName
    End Function

    ''' <summary>
    ''' Yields an empty string unless [GLOBAL].CONFIG is set and this instance has a non-empty
    ''' ConnectionString; only then is CLS_MAESTRA asked for the header table name.
    ''' </summary>
    Private Function GetTableNameByType() As String
        Dim tableName As String = String.Empty
        If Not [GLOBAL].CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                tableName = maestra.GetHeaderTableName("ComplementoServicioParcialConstruccion")
            End If
        End If
        Return tableName
    End Function

    ''' <summary>
    ''' Obtiene la información de un ComplementoServicioParcialConstruccionInfo basado en el identificador interno de la operación
    ''' </summary>
    ''' <param name="GenericOperationId">Identificador de la operación</param>
    ''' <returns>Entidad ComplementoServicioParcialConstruccionInfo</returns>
    Public Function GetComplementoByGenericId(ByVal GenericOperationId As Integer) As CLS_ServiciosParcialesInfo
        Dim tableName As String
        Dim sqlQuery As String
        Dim dtResult As New DataTable
        Dim soDatos As CLS_ServiciosParcialesInfo = Nothing

        Try
            Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            tableName = maestra.GetHeaderTableName("ComplementoServicioParcialConstruccion")
            ' The id is formatted straight into the SQL text: table T and id 57 give "SELECT *
            ' FROM T WHERE OperacionGenericoId = 57". Unlike GetComplementoByOperationId, this
            ' method does not check for an empty table name first.
            sqlQuery = String.Format("SELECT * FROM {0} WHERE OperacionGenericoId = {1}", tableName, GenericOperationId)
            dtResult = ExecuteDatatable(sqlQuery, Nothing, Nothing)

            ' Exit Function returns the default value Nothing, which is the same result as when no
            ' row matches.
            If dtResult Is Nothing Then Exit Function
            ' Only the first matching row is mapped, and any later matches are ignored.
            If dtResult.Rows.Count > 0 Then
                soDatos = GetEntityFromRow(dtResult.Rows(0))
            End If

            Return soDatos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtiene la información de un ComplementoServicioParcialConstruccionInfo basado en el identificador interno del ComplementoServicioParcialConstruccion
    ''' </summary>
    ''' <param name="OperationBookId">Identificador del ComplementoServicioParcialConstruccion</param>
    ''' <param name="OperationId">Identificador de la operación</param>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_ServiciosParcialesInfo)
        Dim tableName As String
        Dim sqlQuery As String
        Dim dtResult As New DataTable
        Dim listadoRetorno As New List(Of CLS_ServiciosParcialesInfo)

        Try
            Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            tableName = maestra.GetHeaderTableName("ComplementoServicioParcialConstruccion")

            ' An empty table name skips the query, so the caller gets an empty list rather than
            ' Nothing.
            If Not String.IsNullOrEmpty(tableName) Then
                ' OperationId fills {1} and OperationBookId fills {2}, the reverse of the
                ' parameter order: a call with (3, 9) produces "OperacionId = 9 AND
                ' OperacionLibroId = 3".
                sqlQuery = String.Format("SELECT * FROM {0} WHERE OperacionId = {1} AND OperacionLibroId = {2}", tableName, OperationId, OperationBookId)
                dtResult = ExecuteDatatable(sqlQuery, Nothing, Nothing)

                If Not dtResult Is Nothing AndAlso dtResult.Rows.Count > 0 Then
                    ' Every returned row becomes one entity, kept in the order the DataTable holds
                    ' them.
                    For Each row As DataRow In dtResult.Rows
                        listadoRetorno.Add(GetEntityFromRow(row))
                    Next
                End If
            End If

            Return listadoRetorno
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Extrae los valores del registro de la consulta y crea un objeto CLS_ServiciosParcialesInfo
    ''' </summary>
    ''' <param name="dRow">Objeto DataRow de donde se tomarán los valores</param>
    ''' <returns>Objeto CLS_ServiciosParcialesInfo</returns>
    Private Function GetEntityFromRow(ByVal dRow As DataRow) As CLS_ServiciosParcialesInfo
        Dim soDatos As CLS_ServiciosParcialesInfo = Nothing

        ' A Nothing row returns Nothing instead of an empty entity.
        If Not dRow Is Nothing Then
            soDatos = New CLS_ServiciosParcialesInfo

            ' Id and OperacionId are assigned as read, with no DBNull check. The text columns go
            ' through ToString, so a DBNull value there becomes an empty string.
            soDatos.Id = dRow("CnsctvoInt")
            soDatos.Version = dRow("version").ToString()
            soDatos.NumPerLicoAut = dRow("numpermlp").ToString()
            soDatos.Calle = dRow("callen").ToString()
            soDatos.NoExterior = dRow("numextn").ToString()
            soDatos.NoInterior = dRow("numintn").ToString()
            soDatos.Referencia = dRow("refern").ToString()
            soDatos.Colonia = dRow("colonian").ToString()
            soDatos.Localidad = dRow("localidadn").ToString()
            soDatos.Municipio = dRow("municipion").ToString()
            soDatos.Estado = dRow("estadon").ToString()
            soDatos.CodigoPostal = dRow("cpn").ToString()
            soDatos.OperacionId = dRow("OperacionId")
            ' IIf puts 0 in place of DBNull. For example, a row whose OperacionLibroId is null
            ' yields OperacionBookId = 0, and OperacionGenericoId is handled the same way on the
            ' next line.
            soDatos.OperacionBookId = IIf(Not IsDBNull(dRow("OperacionLibroId")), dRow("OperacionLibroId"), 0)
            soDatos.OperacionGenericId = IIf(Not IsDBNull(dRow("OperacionGenericoId")), dRow("OperacionGenericoId"), 0)
        End If

        Return soDatos
    End Function

End Class
End Namespace
