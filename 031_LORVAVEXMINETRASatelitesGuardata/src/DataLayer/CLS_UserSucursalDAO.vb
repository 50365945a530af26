' Reads, adds, changes and removes user-to-branch assignments held in the "Aud_UserSucursal" book,
' using the connection string inherited from CLS_BaseDataObject. GetUserSucursal and DeleteByUser
' take a caller-built SQL condition and place it verbatim into the statement. The read resolves
' the table through CLS_MAESTRA, and the delete uses Functions.GetHeaderTableName. Insert and
' Update build field lists and pass them with the book name to the Functions book helpers. Every
' write method prefixes failures with the class and method name, prints them to the console and
' throws them again.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace DataLayer

    Public Class CLS_UserSucursalDAO
        Inherits CLS_BaseDataObject
#Region " Variables "
        ''' <summary>
        ''' Serves as the key for the table-name lookup and as the book name given to InsertinBook
        ''' and UpdateinBook.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "Aud_UserSucursal"
#End Region

#Region " Constructores "
        ''' <summary>
        ''' Constructores de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub
#End Region

#Region " "
        ''' <summary>
        ''' Obtener las sucursales asignadas a los usuarios
        ''' </summary>
        ''' <returns>Retorna los valores encontrados</returns>
        ''' <remarks></remarks>
        Public Function GetUserSucursal(ByVal Filtro As String) As List(Of CLS_UserSucursalInfo)
            ' Filtro is placed after "(num_doc>0) and", so it must be a valid SQL predicate. For
            ' example, "Sucursal = 'B'" yields "select * from <table> where (num_doc>0) and
            ' Sucursal = 'B';". Only rows with a positive num_doc are returned.
            Dim SQL As String = ""
            Dim dt As DataTable = Nothing
            Dim infoList As New List(Of CLS_UserSucursalInfo)

            Try
                Dim maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestra.GetHeaderTableName(m_BookNamePrefix)
                ' An unknown book raises an error instead of giving an empty list.
                If String.IsNullOrEmpty(HeaderTableName) Then
                    Throw New Exception("No existe book Aud_UserSucursal...")
                End If

                SQL = String.Format("select * from {0} where (num_doc>0) and {1};", HeaderTableName, Filtro)
                dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

                If (dt IsNot Nothing) And (dt.Rows.Count > 0) Then
                    For Each row As DataRow In dt.Rows
                        Dim info As New CLS_UserSucursalInfo
                        With info
                            ' num_doc maps to Id. Usuario and Sucursal stay at their defaults when
                            ' the column holds DBNull.
                            .Id = row.Item("num_doc")
                            If Not IsDBNull(row.Item("AsignadoAUsuario")) Then .Usuario = row.Item("AsignadoAUsuario")
                            If Not IsDBNull(row.Item("Sucursal")) Then .Sucursal = row.Item("Sucursal")
                        End With
                        infoList.Add(info)
                    Next
                End If

                Return infoList
            Catch ex As Exception
                Throw ex
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Rejects a Nothing argument with an error. Only the user and branch columns are written,
        ''' and num_doc is not among them.
        ''' </summary>
        Public Function Insert(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
            Try
                If UserSucursalInfo IsNot Nothing Then
                    Dim Fields As New List(Of CLS_FieldValues)
                    With UserSucursalInfo
                        Fields.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.Varchar))
                        Fields.Add(New CLS_FieldValues("Sucursal", .Sucursal, ModEnums.FieldType.Varchar))
                    End With
                    Return Functions.InsertinBook(m_BookNamePrefix, Fields, Nothing, Me.ConnectionString)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Because the rethrown exception keeps only the message, this prefix is what tells
                ' the caller which method failed.
                Dim Msg As String = String.Format("CLS_UserSucursalDAO.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' num_doc is written as a field and also passed as the row key, both taken from the same
        ''' Id.
        ''' </summary>
        Public Function Update(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
            Try
                If UserSucursalInfo IsNot Nothing Then
                    With UserSucursalInfo
                        Dim Fields As New List(Of CLS_FieldValues)
                        Fields.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Long))
                        Fields.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.Varchar))
                        Fields.Add(New CLS_FieldValues("Sucursal", .Sucursal, ModEnums.FieldType.Varchar))
                        Return Functions.UpdateinBook(m_BookNamePrefix, Fields, Nothing, UserSucursalInfo.Id)
                    End With
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_UserSucursalDAO.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Deletes matching rows physically. Rejecting an empty filter guarantees the DELETE always
        ''' carries a WHERE clause, so the whole table cannot be cleared through this method.
        ''' </summary>
        Public Function DeleteByUser(ByVal Filtro As String) As Integer
            Try
                If Not String.IsNullOrEmpty(Filtro) Then
                    Dim HeaderTableName As String = Functions.GetHeaderTableName(m_BookNamePrefix)
                    Dim SQL As String = String.Format("DELETE FROM {0} WHERE {1};", HeaderTableName, Filtro)
                    Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SQL, Me.ConnectionString)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_UserSucursalDAO.DeleteByUser: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
#End Region

    End Class

End Namespace
