' Reads, adds, changes and removes user-to-series assignments held in the "Aud_UserSerie" book,
' with the connection string coming from CLS_BaseDataObject. The reads and deletes take the
' caller's WHERE condition as raw SQL text and place it into the statement unchanged. Reads
' resolve the table through CLS_MAESTRA, while DeleteByUser uses Functions.GetHeaderTableName.
' Insert and Update pass field lists and the book name to the Functions book helpers. Write
' methods prefix any error with the class and method name and print it to the console before
' throwing it again.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace DataLayer
    Public Class CLS_UserSerieDAO
        Inherits CLS_BaseDataObject

#Region " Variables "
        ''' <summary>
        ''' Used both as the lookup key for the physical table name and as the book name handed to
        ''' the Functions insert/update helpers.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "Aud_UserSerie"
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
        ''' Obtener las series asignadas a los usuarios
        ''' </summary>
        ''' <returns>Retorna los valores encontrados</returns>
        ''' <remarks></remarks>
        Public Function GetUserSerie(ByVal Filtro As String) As List(Of CLS_UserSerieInfo)
            ' Filtro must be a complete SQL predicate, because it is appended after "(num_doc>0)
            ' and". For example, Filtro "Serie = 'A'" produces "select * from <table> where
            ' (num_doc>0) and Serie = 'A';".
            Dim SQL As String = ""
            Dim dt As DataTable = Nothing
            Dim infoList As New List(Of CLS_UserSerieInfo)

            Try
                Dim maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestra.GetHeaderTableName(m_BookNamePrefix)
                ' A missing book is reported as an error rather than as an empty result.
                If String.IsNullOrEmpty(HeaderTableName) Then
                    Throw New Exception("No existe book Aud_UserSerie...")
                End If

                SQL = String.Format("select * from {0} where (num_doc>0) and {1};", HeaderTableName, Filtro)
                dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

                If (dt IsNot Nothing) And (dt.Rows.Count > 0) Then
                    For Each row As DataRow In dt.Rows
                        Dim info As New CLS_UserSerieInfo
                        With info
                            ' num_doc becomes Id. Usuario and Serie keep their default values when
                            ' the column is DBNull.
                            .Id = row.Item("num_doc")
                            If Not IsDBNull(row.Item("AsignadoAUsuario")) Then .Usuario = row.Item("AsignadoAUsuario")
                            If Not IsDBNull(row.Item("Serie")) Then .Serie = row.Item("Serie")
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
        ''' A Nothing argument raises an error instead of inserting. Only the user and series
        ''' columns are sent, with num_doc left out.
        ''' </summary>
        Public Function Insert(ByVal UserSerieInfo As CLS_UserSerieInfo) As Integer
            Try
                If UserSerieInfo IsNot Nothing Then
                    Dim Fields As New List(Of CLS_FieldValues)
                    With UserSerieInfo
                        Fields.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.Varchar))
                        Fields.Add(New CLS_FieldValues("Serie", .Serie, ModEnums.FieldType.Varchar))
                    End With
                    Return Functions.InsertinBook(m_BookNamePrefix, Fields, Nothing, Me.ConnectionString)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' The class and method prefix identifies where the error came from, because the
                ' new exception carries only this message text.
                Dim Msg As String = String.Format("CLS_UserSerieDAO.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' num_doc is sent both as a field and as the key argument, so the stored value and the row
        ''' being updated come from the same Id.
        ''' </summary>
        Public Function Update(ByVal UserSerieInfo As CLS_UserSerieInfo) As Integer
            Try
                If UserSerieInfo IsNot Nothing Then
                    With UserSerieInfo
                        Dim Fields As New List(Of CLS_FieldValues)
                        Fields.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Long))
                        Fields.Add(New CLS_FieldValues("AsignadoAUsuario", .Usuario, ModEnums.FieldType.Varchar))
                        Fields.Add(New CLS_FieldValues("Serie", .Serie, ModEnums.FieldType.Varchar))
                        Return Functions.UpdateinBook(m_BookNamePrefix, Fields, Nothing, UserSerieInfo.Id)
                    End With
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_UserSerieDAO.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Removes rows outright rather than negating num_doc. The empty-filter check means this
        ''' method never issues a DELETE without a WHERE clause.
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
                Dim Msg As String = String.Format("CLS_UserSerieDAO.DeleteByUser: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
#End Region

    End Class
End Namespace
