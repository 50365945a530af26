' Reads, inserts, updates and deletes records that link a user to a branch, stored in a book whose
' physical table is found through a name prefix. Reads and deletes build raw SQL against the
' resolved table, with a WHERE clause supplied by the caller. Inserts and updates pass field/value
' lists to inherited book helpers keyed by the same prefix. Insert, Update and DeleteByUser turn
' any failure into a new exception whose message is formatted with the unexpected-error template
' and also written to the console.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Guardata
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer.Guardata
Partial Public Class CLS_UserSucursalDAO
    Inherits CLS_BaseDataObject 
    ''' <summary>
    ''' Every method reaches the table through this book prefix rather than a fixed table name.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "Aud_UserSucursal"

    ''' <summary>
    ''' Obtiene la sucursal del usuario
    ''' </summary>
    ''' <param name="Filtro">Filtro a aplicar</param>
    ''' <returns>Lista de objetos CLS_UserSucursalInfo</returns>
    Public Function GetUserSucursal(ByVal Filtro As String) As List(Of CLS_UserSucursalInfo)
        Dim dr As DataRow
        Dim x As CLS_UserSucursalInfo
        Dim dt As DataTable
        ' Because exceptions are rethrown, this stays Nothing only on failure; a query matching no
        ' rows returns an empty list instead.
        Dim oDatos As List(Of CLS_UserSucursalInfo) = Nothing
        Dim lList As New List(Of CLS_UserSucursalInfo)

        Try
            Dim strTabla As String
            ' The table name is resolved at call time through a CLS_MAESTRA sharing this object's
            ' connection string, and an empty name stops the method before any SQL is built.
            Dim bookname = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(CLS_UserSucursalDAO.m_BookNamePrefix)
            strTabla = bookname
            If String.IsNullOrEmpty(strTabla) Then
                Throw New Exception(Errors.DATALAYER_NO_TABLE_OR_BOOK_TYPE)
            End If

            ' Filtro is inserted verbatim as the WHERE condition, so it must be a complete
            ' condition; for example "c_Usuario = 'x'" produces SELECT * FROM <table> WHERE
            ' c_Usuario = 'x', while an empty Filtro leaves "WHERE " with nothing after it.
            dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}", strTabla, Filtro), ConnectionString)
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                For Each dr In dt.Rows
                    x = New CLS_UserSucursalInfo
                    With x
                        ' c_Id is read without a DBNull check, so that column must hold a value,
                        ' whereas Usuario and Sucursal keep their defaults when null.
                        .Id = dr.Item("c_Id")
                        If Not IsDBNull(dr.Item("c_Usuario")) Then
                            .Usuario = dr.Item("c_Usuario")
                        End If
                        If Not IsDBNull(dr.Item("c_Sucursal")) Then
                            .Sucursal = dr.Item("c_Sucursal")
                        End If
                    End With

                    lList.Add(x)
                Next
            End If
            oDatos = lList
        Catch ex As Exception
            ' The caught exception is rethrown without wrapping, unlike the other methods here.
            Throw ex
        End Try
        Return oDatos
    End Function

    ''' <summary>
    ''' Graba una sucursal de un usuario
    ''' </summary>
    ''' <param name="UserSucursalInfo">Objeto UserSucursalInfo que se desea grabar</param>
    ''' <returns>Identificador del objeto que fue creado en la base de datos</returns>
    Public Function Insert(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
        Dim iResultado As Integer

        Try
            If UserSucursalInfo IsNot Nothing Then

                Dim lFieldValueList As New List(Of CLS_FieldValues)
                With UserSucursalInfo
                    ' Only user and branch are sent; c_Id is not supplied, and the method returns
                    ' whatever identifier InsertinBook reports.
                    lFieldValueList.Add(New CLS_FieldValues("c_Usuario", .Usuario, ModEnums.FieldType.Varchar))
                    lFieldValueList.Add(New CLS_FieldValues("c_Sucursal", .Sucursal, ModEnums.FieldType.Varchar))
                End With

                iResultado = InsertinBook(CLS_UserSucursalDAO.m_BookNamePrefix, lFieldValueList, Nothing, ConnectionString)

            Else
                Throw New Exception(Errors.DATALAYER_NULL_OBJECT)
            End If
        Catch ex As Exception
            ' The null-object error is thrown inside the Try, so it also arrives wrapped; callers
            ' only get the message text, not the original exception type.
            Dim strError As String = String.Format(Errors.BUSINESSLOGIC_ERROR_INESPERADO, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

        Return iResultado
    End Function

    ''' <summary>
    ''' Actualiza un registro en la base de datos
    ''' </summary>
    ''' <param name="UserSucursalInfo">Registro a actualizar</param>
    ''' <returns>Identificador del objeto actualizado</returns>
    Public Function Update(ByVal UserSucursalInfo As CLS_UserSucursalInfo) As Integer
        Dim iResultado As Integer

        Try
            If UserSucursalInfo IsNot Nothing Then

                With UserSucursalInfo
                    Dim lFieldValueList As New List(Of CLS_FieldValues)

                    ' Unlike Insert, c_Id is part of the field list and is also passed separately
                    ' to UpdateinBook as the record key.
                    lFieldValueList.Add(New CLS_FieldValues("c_Id", .Id, ModEnums.FieldType.Numeric))
                    lFieldValueList.Add(New CLS_FieldValues("c_Usuario", .Usuario, ModEnums.FieldType.Varchar))
                    lFieldValueList.Add(New CLS_FieldValues("c_Sucursal", .Sucursal, ModEnums.FieldType.Varchar))

                    iResultado = UpdateinBook(CLS_UserSucursalDAO.m_BookNamePrefix, lFieldValueList, Nothing, UserSucursalInfo.Id)
                End With

            Else
                ' Raised inside the Try, so the caller sees it wrapped in the unexpected-error
                ' message.
                Throw New Exception(Errors.DATALAYER_UPDATE_ARG_NULL)
            End If
        Catch ex As Exception
            Dim strError As String = String.Format(Errors.BUSINESSLOGIC_ERROR_INESPERADO, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

        Return iResultado
    End Function

    ''' <summary>
    ''' Eliminar la sucursal de un usuario en particular
    ''' </summary>
    ''' <param name="Filtro">Filtro para eliminar las sucursales del usuario</param>
    ''' <returns>Cantidad de registros eliminados</returns>
    Public Function DeleteByUser(ByVal Filtro As String) As Integer
        Dim iResultado As Integer
        Dim strTable As String

        Try
            ' A null or empty filter is rejected before anything runs, so no DELETE is ever issued
            ' without a WHERE condition.
            If Not String.IsNullOrEmpty(Filtro) Then
                strTable = GetHeaderTableName(CLS_UserSucursalDAO.m_BookNamePrefix)
                ' The result is the affected-row count from ExecuteNonQuery, which is zero when
                ' the filter matches nothing.
                iResultado = SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE {1}", strTable, Filtro), ConnectionString)
            Else
                Throw New Exception(Errors.DATALAYER_UPDATE_ARG_NULL)
            End If
        Catch ex As Exception
            Dim strError As String = String.Format(Errors.BUSINESSLOGIC_ERROR_INESPERADO, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

        Return iResultado
    End Function

End Class
End Namespace
