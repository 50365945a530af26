' Data access for the user-to-grouping book. It reads a user's groupings by joining a header table
' to its "_Det" detail table, maps header rows into CLS_UsuarioAgrupacion_Info objects, and writes
' records through the shared eBOOK insert, update and raw delete calls. The constructor takes the
' connection string from global configuration and asks CLS_MAESTRA for the header table name from
' the book prefix. The select and delete methods build SQL text around HeaderTableName, so they
' depend on the constructor having resolved it. Each method wraps failures in a new Exception that
' carries only the inner message.
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.LogicBusiness
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.LogicBusiness
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer
    ''' <summary>
    ''' Clase que reperesta el dal del micro eBOOK Usuario Agrupacion
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_UsuarioAgrupacion_DAL
        Public Const BookName As String = "UsuarioAgrupacion"
        Private _connectionString As String
        ''' <summary>
        ''' Resolved once in the constructor from the book prefix; stays String.Empty when no
        ''' connection string is available.
        ''' </summary>
        Public HeaderTableName As String = String.Empty

        ''' <summary>
        ''' Assigned only in the constructor, and only when a connection string was found; otherwise
        ''' it remains Nothing.
        ''' </summary>
        Public MaestraDAL As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Public Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                _connectionString = value
            End Set
        End Property

        Public Sub New()

            ' On a new instance the backing field has not been assigned yet, so this test is true
            ' and the configured system connection string is used when it is non-empty.
            If (String.IsNullOrEmpty(ConnectionString)) Then
                If (Procnasa.GLOBAL.CONFIG.SystemConnectionString IsNot Nothing) _
                    AndAlso (Not String.IsNullOrEmpty(Procnasa.GLOBAL.CONFIG.SystemConnectionString)) Then
                    ConnectionString = Procnasa.GLOBAL.CONFIG.SystemConnectionString

                End If

            End If

            ' The header table name can only be looked up once a connection exists, so this step
            ' must follow the connection string resolution above.
            If Not (String.IsNullOrEmpty(ConnectionString)) Then
                MaestraDAL = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                HeaderTableName = MaestraDAL.GetHeaderTableName(CLS_UsuarioAgrupacion_Info.m_BookPrefix)
            End If
        End Sub

        ''' <summary>
        ''' Obtiene la Relación del Usuario con su Agrupación
        ''' </summary>
        ''' <param name="user">ID del Usuario a Consultar</param>
        ''' <returns>Retorna la relación del Usuario con su grupo</returns>
        ''' <remarks></remarks>
        Public Function getGroupByUser(ByVal user As String) As DataTable
            Try
                ' An empty or Nothing user returns Nothing instead of an empty DataTable, so
                ' callers must check for Nothing.
                If Not String.IsNullOrEmpty(user) Then
                    ' Detail rows are matched on idHeader equal to the header id. Single quotes in
                    ' the user are doubled so the value stays inside the SQL literal; for example,
                    ' O'Neil is sent as O''Neil.
                    Dim grouphd As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT ugt.idAgrupacion, ugt.nombreAgrupacion FROM {0} AS ut INNER JOIN {0}_Det AS ugt ON ut.id = ugt.idHeader WHERE ut.IdUsuario = '{1}'", HeaderTableName, user.Replace("'", "''")), ConnectionString)
                    Return grouphd
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ' Only ex.Message is carried into the new exception; the original exception is not
                ' attached as the inner exception.
                Throw New Exception(String.Format("Error no se pudo obtener la agrupación del usuario: '{0}'", ex.Message))
            End Try
        End Function
        Public Function getEntityObject() As List(Of CLS_UsuarioAgrupacion_Info)
            Dim dtObject As DataTable
            Dim listRoles As List(Of CLS_UsuarioAgrupacion_Info)
            Try
                ' Reads every header row without a filter and maps each one through the DataRow
                ' overload below.
                dtObject = SqlHelper.ExecuteDatatable(String.Format("Select * From {0}", HeaderTableName), ConnectionString)
                listRoles = New List(Of CLS_UsuarioAgrupacion_Info)
                If dtObject IsNot Nothing And dtObject.Rows.Count > 0 Then
                    For Each row As DataRow In dtObject.Rows
                        listRoles.Add(getEntityObject(row))
                    Next
                    Return listRoles
                Else
                    ' A result with no rows yields Nothing rather than an empty list.
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al obtener los datos del objeto Usuario Grupo en el DAL. {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds one info object from a header row. A row of Nothing returns Nothing. Each DBNull
        ''' column is replaced with 0; for example, a null IdAgrupacion becomes 0. Because IIf
        ''' evaluates both branches, the column is read twice, and a missing column name raises an
        ''' error that is rewrapped below.
        ''' </summary>
        Public Function getEntityObject(row As DataRow) As CLS_UsuarioAgrupacion_Info
            Try
                If row IsNot Nothing Then
                    Dim ResultObject As New CLS_UsuarioAgrupacion_Info
                    ResultObject.IdUsuario = IIf(Not row(CLS_UsuarioAgrupacion_Info.m_FieldName_IdUsuario) Is DBNull.Value, row(CLS_UsuarioAgrupacion_Info.m_FieldName_IdUsuario), 0)
                    ResultObject.IdAgrupacion = IIf(Not row(CLS_UsuarioAgrupacion_Info.m_FieldName_IdAgrupacion) Is DBNull.Value, row(CLS_UsuarioAgrupacion_Info.m_FieldName_IdAgrupacion), 0)
                    ResultObject.NombreAgrupacion = IIf(Not row(CLS_UsuarioAgrupacion_Info.m_FieldName_nombreAgrupacion) Is DBNull.Value, row(CLS_UsuarioAgrupacion_Info.m_FieldName_nombreAgrupacion), 0)
                    Return ResultObject
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al obtener los datos del objeto Usuario Grupo en el DAL. {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' There is no declared return type, so the method returns whatever InsertinBook gives back
        ''' as an Object. IdUsuario is sent as text through ToString, IdAgrupacion as an Int field,
        ''' and the name as a Str field. Nothing is passed as the third argument.
        ''' </summary>
        Public Function Insert(ByVal UsuarioAgrupacionInfo As CLS_UsuarioAgrupacion_Info)
            Dim ResultId As Object
            Dim ListFieldString As List(Of CLS_FieldValues)
            Try
                If UsuarioAgrupacionInfo IsNot Nothing Then
                    ListFieldString = New List(Of CLS_FieldValues)
                    With UsuarioAgrupacionInfo
                        ListFieldString.Add(New CLS_FieldValues(CLS_UsuarioAgrupacion_Info.m_FieldName_IdUsuario, .IdUsuario.ToString(), ModEnums.FieldType.Str))
                        ListFieldString.Add(New CLS_FieldValues(CLS_UsuarioAgrupacion_Info.m_FieldName_IdAgrupacion, .IdAgrupacion, ModEnums.FieldType.Int))
                        ListFieldString.Add(New CLS_FieldValues(CLS_UsuarioAgrupacion_Info.m_FieldName_nombreAgrupacion, .NombreAgrupacion, ModEnums.FieldType.Str))
                    End With
                    ResultId = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_UsuarioAgrupacion_Info.m_BookPrefix, ListFieldString, Nothing, ConnectionString)
                Else
                    Throw New Exception("El parámetro RolInfo no es válido.")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al crear el objeto Usuario Grupo en el DAL. {0}", ex.Message))
            End Try
            Return ResultId
        End Function
        ''' <summary>
        ''' Builds the same three-field list as Insert, but passes IdUsuario without calling
        ''' ToString. The record to change is identified by UsuarioAgrupacionInfo.Id, not by the
        ''' user.
        ''' </summary>
        Public Function Update(ByVal UsuarioAgrupacionInfo As CLS_UsuarioAgrupacion_Info)
            Dim ResultId As Object
            Dim ListFieldString As List(Of CLS_FieldValues)
            Try
                If UsuarioAgrupacionInfo IsNot Nothing Then
                    ListFieldString = New List(Of CLS_FieldValues)
                    With UsuarioAgrupacionInfo
                        ListFieldString.Add(New CLS_FieldValues(CLS_UsuarioAgrupacion_Info.m_FieldName_IdUsuario, .IdUsuario, ModEnums.FieldType.Str))
                        ListFieldString.Add(New CLS_FieldValues(CLS_UsuarioAgrupacion_Info.m_FieldName_IdAgrupacion, .IdAgrupacion, ModEnums.FieldType.Int))
                        ListFieldString.Add(New CLS_FieldValues(CLS_UsuarioAgrupacion_Info.m_FieldName_nombreAgrupacion, .NombreAgrupacion, ModEnums.FieldType.Str))
                    End With
                    ResultId = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CLS_UsuarioAgrupacion_Info.m_BookPrefix, ListFieldString, Nothing, UsuarioAgrupacionInfo.Id, ConnectionString)
                Else
                    Throw New Exception("El parámetro RolInfo no es válido.")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al crear el objeto Usuario Grupo en el DAL. {0}", ex.Message))
            End Try

            Return ResultId
        End Function
        ''' <summary>
        ''' Deletes by IdUsuario rather than by Id, so every header row for that user is removed.
        ''' This statement targets only the header table. The return value is the affected-row count
        ''' from ExecuteNonQuery.
        ''' </summary>
        Public Function Delete(ByVal UsuarioAgrupacionInfo As CLS_UsuarioAgrupacion_Info) As Integer
            Dim Result As Integer
            Try
                If UsuarioAgrupacionInfo IsNot Nothing Then
                    ' The user value is concatenated into the SQL without quotes, so the
                    ' comparison only works when IdUsuario forms a valid SQL literal on its own,
                    ' such as a number.
                    Result = SqlHelper.ExecuteNonQuery(String.Format("Delete From {0} Where " & CLS_UsuarioAgrupacion_Info.m_FieldName_IdUsuario & " = {1}", HeaderTableName, UsuarioAgrupacionInfo.IdUsuario), ConnectionString)
                Else
                    Throw New Exception("El objeto UserSucursalInfo no es válido")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al borrar el objeto Usuario Grupo en el DAL. {0}", ex.Message))
            End Try
            Return Result
        End Function
    End Class


End Namespace
