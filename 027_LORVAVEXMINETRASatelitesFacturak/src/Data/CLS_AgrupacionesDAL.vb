' Reads and writes grouping records stored in a table that is looked up at run time for the book
' "gAgrupaciones". Each public method first asks CLS_MAESTRA for that book's header table name and
' stores it in a shared field before building SQL text. It uses this object's connection string,
' or the caller's transaction in one overload. Every read funnels its DataRows through the row
' overload of GetEntityObjects to build CLS_AgrupacionesInfo objects. Insert and Update pass
' column/value pairs to Functions helpers keyed by the book name, while Delete and the lookups run
' SQL directly against the resolved table. ConnectionString must hold a usable value before any
' call that does not take a transaction.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data

Namespace Data

Public Class CLS_AgrupacionesDAL

#Region " Propiedades "

    ''' <summary>
    ''' Not read by any member of this class: BookName returns its own literal, so changing only
    ''' this constant changes no lookup here.
    ''' </summary>
    Public Const m_BookName As String = "gAgrupaciones"

    ''' <summary>
    ''' Every read method overwrites this field with the table name for the book. Insert and Update
    ''' also fill it before checking it, and write nothing and return 0 when the book has no table.
    ''' </summary>
    Private strHeaderTableName As String = String.Empty
    ''' <summary>
    ''' Stored as Object and cast back by FieldName, which supplies the column names used in every
    ''' SQL string and every row read below.
    ''' </summary>
    Private _Fields As Object = New CLS_AgrupacionesInfo.FieldNames()
    Dim _connectionString As String


    ''' <summary>
    ''' The global connection string is copied only when it is not blank; otherwise ConnectionString
    ''' stays Nothing until the caller assigns it.
    ''' </summary>
    Public Sub New()
        If Not String.IsNullOrWhiteSpace(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub
    Public Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
        Set(ByVal Value As String)
            _connectionString = Value
        End Set
    End Property


    ' Propiedades
    Public Overridable ReadOnly Property BookName() As String
        Get
            Return "gAgrupaciones"
        End Get
    End Property
    Public Overridable ReadOnly Property FieldName() As CLS_AgrupacionesInfo.FieldNames
        Get
            Return CType(_Fields, CLS_AgrupacionesInfo.FieldNames)
        End Get
    End Property

#End Region

#Region " Metodos interfaz "

    ''' <summary>
    ''' Each column is copied only when it is not DBNull, so a null column leaves that property at
    ''' whatever default CLS_AgrupacionesInfo gives it. The row must contain all eight named
    ''' columns, because Row.Item throws for a missing one and the error is rethrown below.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_AgrupacionesInfo
        Try

            Dim EInfo As New CLS_AgrupacionesInfo()
            With EInfo
                If Not IsDBNull(Row.Item(Me.FieldName.Id)) Then
                    .Id = Row.Item(Me.FieldName.Id)
                End If
                If Not IsDBNull(Row.Item(Me.FieldName.Nombre)) Then
                    .Nombre = Row.Item(Me.FieldName.Nombre)
                End If
                If Not IsDBNull(Row.Item(Me.FieldName.Descripcion)) Then
                    .Descripcion = Row.Item(Me.FieldName.Descripcion)
                End If
                If Not IsDBNull(Row.Item(Me.FieldName.ParentId)) Then
                    .ParentId = Row.Item(Me.FieldName.ParentId)
                End If
                If Not IsDBNull(Row.Item(Me.FieldName.PrintFormaName)) Then
                    .PrintFormaName = Row.Item(Me.FieldName.PrintFormaName)
                End If
                If Not IsDBNull(Row.Item(Me.FieldName.Origen)) Then
                    .Origen = Row.Item(Me.FieldName.Origen)
                End If

                If Not IsDBNull(Row.Item(Me.FieldName.TipoComprobante)) Then
                    .TipoComprobante = Row.Item(Me.FieldName.TipoComprobante)
                End If
                If Not IsDBNull(Row.Item(Me.FieldName.IsDefault)) Then
                    .IsDefault = Row.Item(Me.FieldName.IsDefault)
                End If
            End With
            Return EInfo
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Construye una agrupación a partir de un identificador de entidad
    ''' </summary>
    ''' <param name="Id">Identificador de la entidad</param>
    ''' <returns>Agrupaciones</returns>
    Public Function GetEntityObjects(ByVal Id As Integer) As CLS_AgrupacionesInfo
        ' Returns Nothing both when the book has no table and when no row has the given key; for
        ' Id 7 and a table named T the query is "Select * from T Where Id = 7".
        Try

            Dim oMaestraInfo As New CLS_gMaestraInfo()
            Dim oMaestraDAL As New CLS_MAESTRA
            oMaestraDAL.ConnectionString = Me._connectionString
            Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName)

            If Not String.IsNullOrEmpty(Me.strHeaderTableName) Then
                Dim Sql As String = String.Format("Select * from {0} Where Id = {1}", Me.strHeaderTableName, Id)

                Dim dtResults As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString, 0)

                If dtResults IsNot Nothing Then
                    If dtResults.Rows.Count > 0 Then
                        ' Only the first row is mapped; Id is expected to identify a single row.
                        Return GetEntityObjects(dtResults.Rows(0))
                    End If
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Obtiene la colección de objetos del libro
    ''' </summary>
    ''' <returns>Lista de objetos del libro</returns>
    Public Function GetEntityObjects() As List(Of CLS_AgrupacionesInfo)
        ' Returns a list only when at least one row exists: both a missing table and an empty
        ' table give Nothing, never an empty list, so callers must test for Nothing.
        Try


            Dim oMaestraDAL As New CLS_MAESTRA
            oMaestraDAL.ConnectionString = Me._connectionString
            Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName)

            If Not String.IsNullOrEmpty(Me.strHeaderTableName) Then
                Dim Sql As String = String.Format("Select * from {0}", Me.strHeaderTableName)

                Dim dtResults As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)

                If dtResults IsNot Nothing Then
                    If dtResults.Rows.Count > 0 Then
                        Dim lstAgrupaciones As New List(Of CLS_AgrupacionesInfo)
                        ' Rows are mapped in the order the query returned them, with no ORDER BY.
                        For Each Row As DataRow In dtResults.Rows
                            lstAgrupaciones.Add(GetEntityObjects(Row))
                        Next
                        Return lstAgrupaciones
                    End If
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Obtiene la agrupación sin clasificar
    ''' </summary>
    ''' <param name="Origen">Origen de la agrupación</param>
    ''' <param name="TipoComprobante">Tipo de comprobante de la agrupación</param>
    ''' <returns>CLS_AgrupacionesInfo</returns>
    Public Function GetAgrupacionSinClasificar(ByVal Origen As String, ByVal TipoComprobante As String) As CLS_AgrupacionesInfo
        ' Unlike the other reads, a book with no table raises an error here instead of returning
        ' Nothing; no matching row still returns Nothing.
        Try

            Dim oMaestraInfo As New CLS_gMaestraInfo()
            Dim oMaestraDAL As New CLS_MAESTRA
            oMaestraDAL.ConnectionString = Me._connectionString
            Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName)

            If Not String.IsNullOrEmpty(Me.strHeaderTableName) Then
                ' Placeholders 3 to 5 are column names and 1 and 2 are values with single quotes
                ' doubled, so Origen O'Brien becomes 'O''Brien'. The LIKE pattern matches a Nombre
                ' containing "Sin" followed later by "Clasifica", such as "Sin Clasificar".
                Dim Sql As String = String.Format("Select * from {0} Where {3} = '{1}' AND {4} = '{2}' AND {5} like '%Sin%Clasifica%'",
                                                Me.strHeaderTableName,
                                                Replace(Origen, "'", "''"),
                                                Replace(TipoComprobante, "'", "''"),
                                                Me.FieldName.Origen,
                                                Me.FieldName.TipoComprobante,
                                                Me.FieldName.Nombre)

                Dim dtResults As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)

                If dtResults IsNot Nothing Then
                    If dtResults.Rows.Count > 0 Then
                        ' When several groupings match, only the first row returned is used.
                        Return GetEntityObjects(dtResults.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No se ha definido la tabla relacionada para el libro " & Me.BookName)
            End If

        Catch ex As Exception
            ' The "table not defined" error thrown above is caught here too and rethrown with the
            ' same message.
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Both the table-name lookup and the query go through the given transaction, and
    ''' ConnectionString is not used. There is no Try block, so errors reach the caller with their
    ''' original type.
    ''' </summary>
    Public Function GetAgrupacionSinClasificar(ByVal Origen As String, ByVal TipoComprobante As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_AgrupacionesInfo
        Dim oMaestraInfo As New CLS_gMaestraInfo()
        Dim oMaestraDAL As New CLS_MAESTRA
        Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName, Transaction)


        If Not String.IsNullOrEmpty(Me.strHeaderTableName) Then
            Dim Sql As String = String.Format("Select * from {0} Where {3} = '{1}' AND {4} = '{2}' AND {5} like '%Sin%Clasifica%'",
                                                Me.strHeaderTableName,
                                                Replace(Origen, "'", "''"),
                                                Replace(TipoComprobante, "'", "''"),
                                                Me.FieldName.Origen,
                                                Me.FieldName.TipoComprobante,
                                                Me.FieldName.Nombre)

            ' Runs on the caller's transaction, so this read takes part in whatever unit of work
            ' that transaction belongs to.
            Dim dtResults As DataTable = Transaction.ExecuteDatable(Sql)

            If dtResults IsNot Nothing Then
                If dtResults.Rows.Count > 0 Then
                    Return GetEntityObjects(dtResults.Rows(0))
                End If
            End If
        Else
            Throw New Exception("No se ha definido la tabla relacionada para el libro " & Me.BookName)
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Obtiene la colección de objetos del libro
    ''' </summary>
    ''' <returns>Lista de objetos del libro</returns>
    Public Function GetAgreupacionesDefault() As List(Of CLS_AgrupacionesInfo)
        ' Selects rows whose IsDefault column equals 1, the value Insert and Update write for
        ' True. Like the parameterless GetEntityObjects, it returns Nothing instead of an empty
        ' list.
        Try
            Dim oMaestraDAL As New CLS_MAESTRA
            oMaestraDAL.ConnectionString = Me._connectionString
            Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName)

            If Not String.IsNullOrEmpty(Me.strHeaderTableName) Then
                Dim Sql As String = String.Format("Select * from {0} where {1} = 1", Me.strHeaderTableName, Me.FieldName.IsDefault)

                Dim dtResults As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString, 0)

                If dtResults IsNot Nothing Then
                    If dtResults.Rows.Count > 0 Then
                        Dim lstAgrupaciones As New List(Of CLS_AgrupacionesInfo)
                        For Each Row As DataRow In dtResults.Rows
                            lstAgrupaciones.Add(GetEntityObjects(Row))
                        Next
                        Return lstAgrupaciones
                    End If
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the raw DataTable without mapping rows to entities. It returns Nothing only when the
    ''' book has no table, and an empty table when nothing matches.
    ''' </summary>
    Public Function GetAgrupacionesProveedores() As System.Data.DataTable
        Try

            Dim oMaestraDAL As New CLS_MAESTRA
            oMaestraDAL.ConnectionString = Me._connectionString
            Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName)

            If Not String.IsNullOrEmpty(Me.strHeaderTableName) Then
                ' The pattern has a leading wildcard only, so Origen must end with "Proveedor":
                ' "NotaProveedor" matches but "Proveedores" does not.
                Dim Sql As String = String.Format("Select * from {0} where {1} like '%Proveedor'", strHeaderTableName, Me.FieldName.Origen)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString, 0)

                Return dt
            End If
        Catch ex As Exception
            ' Unlike the other methods, this wraps the message with context about supplier
            ' groupings.
            Throw New Exception(String.Format("Error al obtener las agrupaciones del proveedor. Error: {0}", ex.Message))
        End Try
        Return Nothing
    End Function

#End Region

#Region " Metodos de actualización "

    ''' <summary>
    ''' Returns whatever InsertinBook returns, or 0 for a Nothing argument or a book without a
    ''' table. Id is not among the values sent.
    ''' </summary>
    Public Function Insert(ByVal AgrupacionInfo As CLS_AgrupacionesInfo) As Integer

        Try
            If Not AgrupacionInfo Is Nothing Then
                With AgrupacionInfo
                    Dim FieldValues As New List(Of CLS_FieldValues)
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.Nombre, .Nombre))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.Descripcion, .Descripcion))
                    ' ParentId is the only value tagged with an explicit field type; the others
                    ' use the CLS_FieldValues default.
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.ParentId, .ParentId, ModEnums.FieldType.Int))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.PrintFormaName, .PrintFormaName))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.Origen, .Origen))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.TipoComprobante, .TipoComprobante))
                    ' IIf yields 1 or 0, and CStr turns it into the text "1" or "0", the form
                    ' GetAgreupacionesDefault compares against.
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.IsDefault, CStr(IIf(.IsDefault = True, 1, 0))))

                    Dim oMaestraDAL As New CLS_MAESTRA
                    oMaestraDAL.ConnectionString = Me._connectionString
                    Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName)

                    ' strHeaderTableName is resolved for the book first. The value itself is not
                    ' used here, because InsertinBook is given the book name.
                    If Not String.IsNullOrWhiteSpace(Me.strHeaderTableName) Then
                        Return Functions.InsertinBook(Me.BookName, FieldValues, Nothing, Me.ConnectionString)
                    End If

                End With
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' The row is identified by .Id, passed separately from the field list. All seven columns are
    ''' always written, so the caller must supply a fully populated entity or unset properties
    ''' overwrite stored values.
    ''' </summary>
    Public Function Update(ByVal AgrupacionesInfo As CLS_AgrupacionesInfo) As Integer
        Try
            If Not AgrupacionesInfo Is Nothing Then
                With AgrupacionesInfo
                    Dim FieldValues As New List(Of CLS_FieldValues)
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.Nombre, .Nombre))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.Descripcion, .Descripcion))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.ParentId, .ParentId, ModEnums.FieldType.Int))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.PrintFormaName, .PrintFormaName))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.Origen, .Origen))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.TipoComprobante, .TipoComprobante))
                    FieldValues.Add(New CLS_FieldValues(Me.FieldName.IsDefault, CStr(IIf(.IsDefault = True, 1, 0))))

                    Dim oMaestraDAL As New CLS_MAESTRA
                    oMaestraDAL.ConnectionString = Me._connectionString
                    Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName)

                    ' Same rule as Insert: the table name is resolved first. If the book has
                    ' none, nothing is updated and 0 is returned.
                    If Not String.IsNullOrWhiteSpace(Me.strHeaderTableName) Then
                        Return Functions.UpdateinBook(Me.BookName, FieldValues, Nothing, .Id, Me._connectionString)
                    End If

                End With
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Elimina una agrupación
    ''' </summary>
    ''' <returns>Integer</returns>
    Public Function Delete(ByVal Id As Integer) As Integer
        ' The batch appends SELECT @@ROWCOUNT, so the scalar returned is the number of rows the
        ' delete removed: 1 when Id existed, 0 when it did not.
        Try

            Dim oMaestraDAL As New CLS_MAESTRA
            oMaestraDAL.ConnectionString = Me._connectionString
            Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName)

            If Not String.IsNullOrEmpty(Me.strHeaderTableName) Then
                Return SqlHelper.ExecuteScalar(String.Format("Delete From {0} Where Id = {1}; SELECT @@ROWCOUNT", Me.strHeaderTableName, Id), Me.ConnectionString, 0)
            Else
                ' Nothing in a function returning Integer converts to 0, so a missing table reads
                ' the same as deleting no rows.
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks up the id of the grouping whose Origen, TipoComprobante and Nombre all equal the given
    ''' values, with single quotes doubled in each value.
    ''' </summary>
    Public Function VerificaAgrupacionDefault(OrigenSat As String, TipoComprobanteSAT As String, NombreSat As String) As Integer
        Try

            Dim oMaestraDAL As New CLS_MAESTRA
            oMaestraDAL.ConnectionString = Me._connectionString
            Me.strHeaderTableName = oMaestraDAL.GetHeaderTableName(Me.BookName)
            ' The scalar is converted implicitly to Integer. Placeholders 4 to 6 are column names
            ' and 1 to 3 are the escaped values.
            Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(String.Format("Select id from {0} where {4} = '{1}' AND {5} = '{2}' AND {6} = '{3}'", Me.strHeaderTableName, Replace(OrigenSat, "'", "''"), Replace(TipoComprobanteSAT, "'", "''"), Replace(NombreSat, "'", "''"), Me.FieldName.Origen, Me.FieldName.TipoComprobante, Me.FieldName.Nombre), Me.ConnectionString, 0)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

End Class
End Namespace
