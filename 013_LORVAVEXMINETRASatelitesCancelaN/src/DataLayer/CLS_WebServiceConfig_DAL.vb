' Reads and writes web service configuration records (key, URL and XML namespace) kept in the
' "WebServiceConfig" database book. Each lookup first asks CLS_MAESTRA for the book's header table
' name and throws if it is blank. It then selects rows by document number or by key and maps the
' first row through CreateInstance. Insert and Update turn the entity into a field/value list with
' CreateValues and pass it to the book routines in Functions. Every call uses ConnectionString,
' which the constructor seeds, and every failure is rethrown as a plain Exception whose message
' carries a prefix.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer


    Public Class CLS_WebServiceConfig_DAL

        Public Const BookName As String = "WebServiceConfig"

        Public Sub New()
            ' The global connection string is copied only when the config object exists and its
            ' string is non-empty. Otherwise ConnectionString stays Nothing until a caller assigns
            ' it.
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If

        End Sub
        ''' <summary>
        ''' The ConnectionStrng for this DAL
        ''' </summary>
        Public Property ConnectionString As String


        ''' <summary>
        ''' Get a niceness entity using the primary key as a criteria
        ''' </summary>
        ''' <param name="Id"></param>
        Public Function GetEntityObject(Id As Integer) As CLS_WebServiceConfig_Info
            Try
                Dim dt As DataTable
                ' The header table name is looked up again on every call, using this DAL's own
                ' connection string.
                Dim headTable As String = New CLS_MAESTRA() With {
.ConnectionString = Me.ConnectionString
}.GetHeaderTableName("WebServiceConfig")
                If String.IsNullOrWhiteSpace(headTable) Then
                    Throw New Exception(String.Format("No existe libro [{0}] en la base de datos o la definición del mismo es invalida", "WebServiceConfig"))
                End If

                ' Id is an Integer, so it is written into the SQL text as a number literal. For
                ' example, Id 7 gives "... WHERE NUM_DOC = 7".
                dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1}", headTable, Id), Me.ConnectionString)

                If dt IsNot Nothing Then
                    ' Only the first matching row is mapped. When no row matches, the method
                    ' returns Nothing rather than throwing.
                    If dt.Rows.Count > 0 Then
                        Return CreateInstance(dt.Rows(0))
                    End If
                End If

                Return Nothing
            Catch ex As Exception
                ' Callers get a plain Exception whose message is prefixed, such as
                ' "GetEntityObject->...". The caught exception is not attached as the inner
                ' exception.
                Throw New Exception(String.Format("GetEntityObject->{0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Get a niceness entity using the Clave as a criteria
        ''' </summary>
        ''' <param name="Clave"></param>
        Public Function GetEntityObject(Clave As String) As CLS_WebServiceConfig_Info
            Try
                Dim dt As DataTable
                Dim headTable As String = New CLS_MAESTRA() With {
                        .ConnectionString = Me.ConnectionString
                         }.GetHeaderTableName("WebServiceConfig")
                If String.IsNullOrWhiteSpace(headTable) Then
                    Throw New Exception(String.Format("No existe libro [{0}] en la base de datos o la definición del mismo es invalida", "WebServiceConfig"))
                End If
                Using cn As New SqlConnection(Me.ConnectionString)
                    ' Table and column names are formatted into the text because SQL parameters
                    ' cannot stand for identifiers. The key value itself goes in as @Clave.
                    Using cmd As New SqlCommand(String.Format("SELECT * FROM {0} WHERE {1} = @Clave", headTable, CLS_WebServiceConfig_Info.FieldName.Clave), cn)
                        ' A Nothing key is sent as an empty string, so the query runs and matches
                        ' rows whose key is empty.
                        cmd.Parameters.AddWithValue("@Clave", If(Clave, String.Empty))
                        dt = New DataTable()
                        Using da As New SqlDataAdapter(cmd)
                            ' The adapter opens the closed connection for Fill and closes it
                            ' again. The Using blocks then dispose the adapter, command and
                            ' connection.
                            da.Fill(dt)
                        End Using
                    End Using
                End Using
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Return CreateInstance(dt.Rows(0))
                    End If
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject->{0}", ex.Message))
            End Try
        End Function

        Private Function CreateInstance(dr As DataRow) As CLS_WebServiceConfig_Info
            Try

                If dr Is Nothing Then
                    Return Nothing
                End If
                Dim obj As New CLS_WebServiceConfig_Info
                With obj
                    ' A column is copied only when it is not DBNull, so a null column leaves the
                    ' property at its default (0 or Nothing). A column absent from the row throws,
                    ' and the error is rewrapped with "CreateInstance->".
                    If Not IsDBNull(dr(CLS_WebServiceConfig_Info.FieldName.Id)) Then
                        .Id = CType(dr(CLS_WebServiceConfig_Info.FieldName.Id), Integer)
                    End If
                    If Not IsDBNull(dr(CLS_WebServiceConfig_Info.FieldName.Clave)) Then
                        .Clave = CType(dr(CLS_WebServiceConfig_Info.FieldName.Clave), String)
                    End If
                    If Not IsDBNull(dr(CLS_WebServiceConfig_Info.FieldName.URL)) Then
                        .URL = CType(dr(CLS_WebServiceConfig_Info.FieldName.URL), String)
                    End If
                    If Not IsDBNull(dr(CLS_WebServiceConfig_Info.FieldName.XMLNS)) Then
                        .XMLNS = CType(dr(CLS_WebServiceConfig_Info.FieldName.XMLNS), String)
                    End If

                End With
                Return obj
            Catch ex As Exception
                Throw New Exception(String.Format("CreateInstance->{0}", ex.Message))
            Finally


            End Try
        End Function

        Public Function Insert(EntityObject As CLS_WebServiceConfig_Info) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    ' The result is whatever InsertinBook returns. A Nothing entity ends up with
                    ' the message "Error al insertar un objeto No se puede insertar un objeto
                    ' NULO". The message is written to the console before it is rethrown.
                    Return Functions.InsertinBook("WebServiceConfig", CreateValues(EntityObject), Nothing, Me.ConnectionString)
                Else
                    Throw New Exception("No se puede insertar un objeto NULO")
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("Error al insertar un objeto {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try


        End Function

        Public Function Update(EntityObject As CLS_WebServiceConfig_Info) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    ' Update names the target row by EntityObject.Id, which is passed apart from
                    ' the value list. A Nothing entity reuses the insert text behind the update
                    ' prefix.
                    Return Functions.UpdateinBook("WebServiceConfig", CreateValues(EntityObject), Nothing, EntityObject.Id, Me.ConnectionString)
                Else
                    Throw New Exception("No se puede insertar un objeto NULO")
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("Error al actualizar un objeto {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try


        End Function

        Private Function CreateValues(EntityObject As CLS_WebServiceConfig_Info) As List(Of CLS_FieldValues)
            Try
                Dim values As New List(Of CLS_FieldValues)
                Dim DefaultDateTimeNull As New DateTime(1753, 1, 1)
                With EntityObject
                    ' Clave is sent as a Car field, while URL and XMLNS are sent as Txt fields. Id
                    ' is left out of the list, and Update supplies it separately.
                    values.Add(New CLS_FieldValues(CLS_WebServiceConfig_Info.FieldName.Clave, .Clave, ModEnums.FieldType.Car))
                    values.Add(New CLS_FieldValues(CLS_WebServiceConfig_Info.FieldName.URL, .URL, ModEnums.FieldType.Txt))
                    values.Add(New CLS_FieldValues(CLS_WebServiceConfig_Info.FieldName.XMLNS, .XMLNS, ModEnums.FieldType.Txt))


                End With
                Return values
            Catch ex As Exception
                Throw New Exception(String.Format("CreateValues->{0}", ex.Message))
            Finally


            End Try

        End Function

    End Class
End Namespace
