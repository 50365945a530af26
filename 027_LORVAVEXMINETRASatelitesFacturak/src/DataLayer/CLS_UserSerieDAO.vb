' Reads, adds, changes and removes the user-to-series assignments kept in the eFact_UserSerie
' book, mapping NOMBRESERIE to Usuario and VALUESERIE to Serie on CLS_UserSerieInfo. Reads resolve
' the physical table through CLS_MAESTRA, the deletes use Functions.GetHeaderTableName, and
' inserts and updates go through the book functions by name. Several methods take caller-built SQL
' fragments, each in a different shape. GetUserSerie and GetUserSerieAsDataTable take text that
' follows the table or the join, while DeleteByUser takes only the condition after WHERE. Most
' failures are written to the console and rethrown as new exceptions carrying a method prefix.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer
    Public Class CLS_UserSerieDAO
        Inherits CLS_BaseDataObject
        Public Const m_BookNamePrefix As String = "eFact_UserSerie"
        ''' <summary>
        ''' Filtro is appended right after the table name, so it must carry its own WHERE keyword or
        ''' be empty. For example, "WHERE VALUESERIE='A'" gives SELECT * FROM &lt;table&gt; WHERE
        ''' VALUESERIE='A'. Returns an empty list when no rows match, and throws, asking for the
        ''' book to be created, when the book has no table name.
        ''' </summary>
        Public Function GetUserSerie(ByVal Filtro As String) As List(Of EntityObjects.CLS_UserSerieInfo)
            GetUserSerie = Nothing
            Dim lstResult As List(Of EntityObjects.CLS_UserSerieInfo) = New List(Of EntityObjects.CLS_UserSerieInfo)
            Dim DtUserSerie As DataTable, DrUserSerie As DataRow
            Try
                Dim Maestra As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableName As String = Maestra.GetHeaderTableName(m_BookNamePrefix)
                If Not String.IsNullOrEmpty(TableName) Then
                    DtUserSerie = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} {1}", TableName, Filtro), Me.ConnectionString)
                    If DtUserSerie IsNot Nothing And DtUserSerie.Rows.Count > 0 Then
                        For Each DrUserSerie In DtUserSerie.Rows

                            Dim userSerie As New EntityObjects.CLS_UserSerieInfo

                            With userSerie
                                ' ID must be non-null here because CInt is applied directly. The
                                ' two text columns are copied only when present and otherwise keep
                                ' the defaults of a new CLS_UserSerieInfo.
                                .Id = CInt(DrUserSerie("ID"))
                                If Not IsDBNull(DrUserSerie("NOMBRESERIE")) Then .Usuario = CStr(DrUserSerie("NOMBRESERIE"))
                                If Not IsDBNull(DrUserSerie("VALUESERIE")) Then .Serie = CStr(DrUserSerie("VALUESERIE"))


                            End With
                            lstResult.Add(userSerie)
                        Next
                    End If

                    GetUserSerie = lstResult
                Else
                    Throw New Exception("USERSERIEDAO:GetUserSerieAsDataTable: " _
                                            & "Es necesario crear el Documento *" & CLS_UserSerieDAO.m_BookNamePrefix & "*.")
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Joins the series table with the eFact_VerieTipoComprobante table on VALUESERIE and
        ''' returns only Id, NOMBRESERIE and that table's VALUESERIE_CONCEPT. Filtro follows the ON
        ''' condition, so it can be a WHERE clause such as "WHERE a.NOMBRESERIE='x'", using the a
        ''' and b aliases.
        ''' </summary>
        Public Function GetUserSerieAsDataTable(ByVal Filtro As String) As DataTable

            Dim DtUserSerie As DataTable = Nothing
            Dim TableName As String
            Dim TableNameCatalog As String
            Try
                Dim Maestra As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                TableName = Maestra.GetHeaderTableName(m_BookNamePrefix)
                TableNameCatalog = Maestra.GetHeaderTableName("eFact_VerieTipoComprobante")
                If Not String.IsNullOrEmpty(TableName) Then
                    DtUserSerie = SqlHelper.ExecuteDatatable(String.Format("Select Id,NOMBRESERIE,b.VALUESERIE_CONCEPT from {0} a inner join {2} b
                                                                            on  a.VALUESERIE= b.VALUESERIE {1} ", TableName, Filtro, TableNameCatalog), Me.ConnectionString)
                Else
                    Throw New Exception("USERSERIEDAO:GetUserSerieAsDataTable: " _
                                            & "Es necesario crear el Documento *" & CLS_UserSerieDAO.m_BookNamePrefix & "*.")
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return DtUserSerie
        End Function

        ''' <summary>
        ''' Only NOMBRESERIE and VALUESERIE are written, and no ID is sent. A Nothing argument
        ''' throws, and the Catch turns that into
        ''' "UserSerieDAO::Insert::ERROR:UserSerieDAO::Insert::UserSerie Is nothing!!!".
        ''' </summary>
        Public Function Insert(ByVal UserSerieInfo As EntityObjects.CLS_UserSerieInfo) As Integer

            Try
                If UserSerieInfo IsNot Nothing Then
                    'Campos a insertar en la tabla de usuario
                    Dim lstFields As New List(Of CLS_FieldValues)
                    With UserSerieInfo
                        lstFields.Add(New CLS_FieldValues("NOMBRESERIE", UserSerieInfo.Usuario, ModEnums.FieldType.STRING))
                        lstFields.Add(New CLS_FieldValues("VALUESERIE", UserSerieInfo.Serie, ModEnums.FieldType.STRING))

                    End With
                    Return Functions.InsertinBook(m_BookNamePrefix, lstFields, Nothing, Me.ConnectionString)
                Else
                    Throw New Exception("UserSerieDAO::Insert::UserSerie Is nothing!!!")
                End If
            Catch ex As Exception
                Dim errMsg As String = String.Format("UserSerieDAO::Insert::ERROR:{0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try

        End Function


        ''' <summary>
        ''' Unlike Insert, the field list includes ID as a LONG, and UserSerieInfo.Id is also the
        ''' key of the record to overwrite. This UpdateinBook call takes no connection string
        ''' argument, so Me.ConnectionString is not passed to it.
        ''' </summary>
        Public Function Update(ByVal UserSerieInfo As EntityObjects.CLS_UserSerieInfo) As Integer

            Try
                If UserSerieInfo IsNot Nothing Then
                    With UserSerieInfo
                        'Lista de campos a actualizar
                        Dim lstFields As New List(Of CLS_FieldValues)
                        lstFields.Add(New CLS_FieldValues("ID", UserSerieInfo.Id, ModEnums.FieldType.LONG))
                        lstFields.Add(New CLS_FieldValues("NOMBRESERIE", UserSerieInfo.Usuario, ModEnums.FieldType.STRING))
                        lstFields.Add(New CLS_FieldValues("VALUESERIE", UserSerieInfo.Serie, ModEnums.FieldType.STRING))

                        Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, lstFields, Nothing, UserSerieInfo.Id)

                    End With
                Else
                    Throw New Exception("UserSerieDAO::Update::UserSerie is nothing!!!")
                End If
            Catch ex As Exception
                Dim errMsg As String = String.Format("UserSerieDAO::Update::ERROR:{0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Function

        ''' <summary>
        ''' Deletes by the NOMBRESERIE and VALUESERIE pair rather than by Id, so every row holding
        ''' that pair is removed. Apostrophes are doubled, so a Serie of A'B is sent as 'A''B'.
        ''' </summary>
        Public Function Delete(ByVal UserSerieInfo As EntityObjects.CLS_UserSerieInfo) As Integer

            Try
                If UserSerieInfo IsNot Nothing Then
                    Dim _TableName As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(m_BookNamePrefix)
                    Return SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE NOMBRESERIE='{1}' AND VALUESERIE='{2}'", _TableName, Replace(UserSerieInfo.Usuario, "'", "''"), Replace(UserSerieInfo.Serie, "'", "''")), Me.ConnectionString)
                Else
                    Throw New Exception("UserSerieDAO::Update::UserSerie is nothing!!!")
                End If
            Catch ex As Exception
                Dim errMsg As String = String.Format("UserSerieDAO::Delete::ERROR:{0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try

        End Function


        ''' <summary>
        ''' Filtro is the condition body without the WHERE keyword; for example, "NOMBRESERIE='x'"
        ''' gives DELETE FROM &lt;table&gt; WHERE NOMBRESERIE='x'. An empty or Nothing filter is
        ''' rejected before any SQL runs, so this method never issues a DELETE without a condition.
        ''' </summary>
        Public Function DeleteByUser(ByVal Filtro As String) As Integer

            Try
                If Not String.IsNullOrEmpty(Filtro) Then
                    Dim _TableName As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(m_BookNamePrefix)
                    Return SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE {1}", _TableName, Filtro), Me.ConnectionString)
                Else
                    Throw New Exception("UserSerieDAO::Update::UserSerie is nothing!!!")
                End If
            Catch ex As Exception
                Dim errMsg As String = String.Format("UserSerieDAO::DeleteByUser::ERROR:{0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try

        End Function

    End Class
End Namespace
