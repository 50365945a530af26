Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.LOGIC
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace DataLayer
''' <summary>
''' Clase para administra las sucursales por usuario.
''' </summary>
''' <remarks></remarks>
Partial Public Class CLS_UserSucursalDAO
    Inherits CLS_BaseDataObject

#Region "Constantes"

    Public Const m_BookNamePrefix As String = "eFact_UserSucursal"

#End Region

#Region "Funciones Públicas"

    ''' <summary>
    ''' Obtiene las sucursales del usuario de la aplicación
    ''' </summary>
    ''' <param name="Filtro">Filtro a Aplicar</param>
    ''' <returns>Si existen registros regresa una Lista de objetos de Tipo CLS_UserSucursalInfo en caso cotrario <b>NULL</b></returns>
    ''' <remarks></remarks>
    Public Function GetUserSucursal(ByVal Filtro As String) As List(Of CLS_UserSucursalInfo)

        Dim result As List(Of CLS_UserSucursalInfo) = Nothing
        Dim listresults As New List(Of CLS_UserSucursalInfo)

        Try
            Dim HeaderTable As String
            Dim mainBook As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            HeaderTable = mainBook.GetHeaderTableName(m_BookNamePrefix)
            If String.IsNullOrEmpty(HeaderTable) Then
                Throw New Exception("No se econtró el libro eFact_UserSucursal")
            End If

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * FROM {0} Where {1}", HeaderTable, Filtro), Me.ConnectionString)
            Dim row As DataRow

            Dim resultinfo As CLS_UserSucursalInfo

            If dt IsNot Nothing And dt.Rows.Count > 0 Then
                For Each row In dt.Rows
                    resultinfo = New CLS_UserSucursalInfo
                    With resultinfo
                        .Id = CInt(row(CLS_UserSucursalInfo.FieldName.Id))

                        If Not IsDBNull(row(CLS_UserSucursalInfo.FieldName.Usuario)) Then
                            .Usuario = row(CLS_UserSucursalInfo.FieldName.Usuario)
                        End If

                        If Not IsDBNull(row(CLS_UserSucursalInfo.FieldName.Sucursal)) Then
                            .Sucursal = row(CLS_UserSucursalInfo.FieldName.Sucursal)
                        End If
                    End With
                    ''agrega el objeto a la lista
                    listresults.Add(resultinfo)
                Next

            End If

            result = listresults

        Catch ex As Exception
            Throw ex
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Función que Inserta la sucursal por usuario en la base de datos
    ''' </summary>
    ''' <param name="UserSucursalInfo">El objeto de tipo CLS_UserSucursalInfo que deseamos insertar</param>
    ''' <returns>retorna el Id autonumerico insertado</returns>
    ''' <remarks></remarks>
    Public Function Insert(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer

        Dim result As Integer
        Dim ListString As List(Of CLS_FieldValues)

        Try
            If UserSucursalInfo IsNot Nothing Then
                ListString = New List(Of CLS_FieldValues)
                With UserSucursalInfo
                    ListString.Add(New CLS_FieldValues(CLS_UserSucursalInfo.FieldName.Usuario, .Usuario, ModEnums.FieldType.Str))
                    ListString.Add(New CLS_FieldValues(CLS_UserSucursalInfo.FieldName.Sucursal, .Sucursal, ModEnums.FieldType.Str))
                End With

                result = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, ListString, Nothing, ConnectionString)
            Else
                Throw New Exception("El objeto CLS_UserSucursalInfo no es válido")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al intentar crear el Sucursal del Usuario: '{0}'", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Función que actualiza la sucursal del usuario
    ''' </summary>
    ''' <param name="UserSucursalInfo">El objeto de tipo CLS_UserSucursalInfo que deseamos actualizar</param>
    ''' <returns>retorna el Id actualizado</returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
        Dim result As Integer

        Try

            If UserSucursalInfo IsNot Nothing Then

                With UserSucursalInfo

                    Dim ListString As New List(Of CLS_FieldValues)


                    ListString.Add(New CLS_FieldValues(CLS_UserSucursalInfo.FieldName.Id, .Id, ModEnums.FieldType.Int))
                    ListString.Add(New CLS_FieldValues(CLS_UserSucursalInfo.FieldName.Usuario, .Usuario, ModEnums.FieldType.Str))
                    ListString.Add(New CLS_FieldValues(CLS_UserSucursalInfo.FieldName.Sucursal, .Sucursal, ModEnums.FieldType.Str))

                    result = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, ListString, Nothing, UserSucursalInfo.Id)

                End With
            Else
                Throw New Exception("El objeto UserSucursalInfo no es válido")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al intentar actualizar el Sucursal del Usuario: '{0}'", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Función que elimina la sucursal del usuario en la base de datos.
    ''' </summary>
    ''' <param name="UserSucursalInfo">El objeto de tipo CLS_UserSucursalInfo que deseamos borrar</param>
    ''' <returns>retorna el numero de registros borrados</returns>
    ''' <remarks></remarks>
    Public Function Delete(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer

        Dim result As Integer
        Dim TableName As String

        Try
            If UserSucursalInfo IsNot Nothing Then

                TableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(m_BookNamePrefix)
                result = Procnasa.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("Delete from {0} Where " & CLS_UserSucursalInfo.FieldName.Usuario & " = '{1}' And " & CLS_UserSucursalInfo.FieldName.Sucursal & "='{2}'", TableName,
                                                                                     If(UserSucursalInfo.Usuario, String.Empty).Replace("'", "''"),
                                                                                     If(UserSucursalInfo.Sucursal, String.Empty).Replace("'", "''")), Me.ConnectionString)
            Else
                Throw New Exception("El objeto UserSucursalInfo no es válido")
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("Error al intentar Eliminar la sucursal del Usuario '{0}'", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Función que elimina la sucursal del usuario en la base de datos.
    ''' </summary>
    ''' <param name="Filtro">El filtro a calcular</param>
    ''' <returns>retorna el numero de registros borrados</returns>
    ''' <remarks></remarks>
    Public Function DeleteByUser(ByVal Filtro As String) As Integer
        Dim result As Integer
        Dim TableName As String

        Try
            If Not String.IsNullOrEmpty(Filtro) Then

                TableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(m_BookNamePrefix)
                result = Procnasa.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("Delete from {0} Where {1}", TableName, Filtro), Me.ConnectionString)
            Else
                Throw New Exception("El objeto UserSucursalInfo no es válido")
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("Error al intentar Eliminar la sucursal del Usuario '{0}'", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return result
    End Function
#End Region

End Class
End Namespace
