' Reads and writes records of the "gMaestraObservaciones" book: a UUID plus five observation text
' fields. Every query first asks CLS_MAESTRA for the book's header table name and then runs SQL
' against that table. Writes go through the eBOOK InsertinBook and UpdateinBook helpers, fed by
' FillValues. Reads map the first row back through Fillobject. The column names in both directions
' come from the same GetMinetraText keys. Most methods take an optional transaction; when it is
' Nothing they run on ConnectionString instead.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA


Namespace Data
Public Class CLS_gMaestraObservaciones_DAL
    ''' <summary>
    ''' Book key passed to CLS_MAESTRA and to the eBOOK insert and update helpers; every query
    ''' resolves its table from it.
    ''' </summary>
    Public Const BookName As String = "gMaestraObservaciones"

    ''' <summary>
    ''' ConnectionString is filled only when the global config exists and has a non-empty system
    ''' connection string. Otherwise it stays Nothing and the caller must set it before any call.
    ''' </summary>
    Public Sub New()
        If (PROCNASA.GLOBAL.CONFIG IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) Then
            Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    Public Property ConnectionString As String

    ''' <summary>
    ''' Returns Nothing when no row matches the Id, or when the query yields no table (that path
    ''' falls through to the final Return). Any failure, including an unresolved header table, is
    ''' rethrown wrapped in a localized message.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_gMaestraObservaciones_Info
        Try
            Dim maestra As New CLS_MAESTRA With {
            .ConnectionString = Me.ConnectionString
        }
            Dim header As String = maestra.GetHeaderTableName(Me.BookName)
            If String.IsNullOrWhiteSpace(header) Then Throw New Exception(String.Format("No se pudo determinar la tabla del libro {0}", Me.BookName))

            ' Id is an Integer, so it is formatted straight into the SQL text. Only the first
            ' matching row is used.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from [{0}] where Id = {1}", header, Id), Me.ConnectionString)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    Return Fillobject(dt.Rows(0))
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format([GLOBAL].GetMinetraText("2024-02-14T15:35:54_0"), ex.Message))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps a row onto a new entity. A column holding DBNull is skipped, so that property keeps its
    ''' default value. The column names are looked up with GetMinetraText, so every key must resolve
    ''' to a column in the selected row or the indexer throws.
    ''' </summary>
    Private Function Fillobject(ByVal row As DataRow) As CLS_gMaestraObservaciones_Info
        Try
            If row Is Nothing Then Return Nothing

            Dim o As New CLS_gMaestraObservaciones_Info
            With o
                If Not IsDBNull(row([GLOBAL].GetMinetraText("2024-02-14T15:35:54"))) Then .Id = CInt(row([GLOBAL].GetMinetraText("2024-02-14T15:35:54")))
                If Not IsDBNull(row([GLOBAL].GetMinetraText("2024-02-14T15:35:57"))) Then .UUID = CStr(row([GLOBAL].GetMinetraText("2024-02-14T15:35:57")))
                If Not IsDBNull(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14"))) Then .Observaciones1 = CStr(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14")))
                If Not IsDBNull(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14_1"))) Then .Observaciones2 = CStr(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14_1")))
                If Not IsDBNull(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14_2"))) Then .Observaciones3 = CStr(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14_2")))
                If Not IsDBNull(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14_3"))) Then .Observaciones4 = CStr(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14_3")))
                If Not IsDBNull(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14_4"))) Then .Observaciones5 = CStr(row([GLOBAL].GetMinetraText("2024-02-14T15:36:14_4")))
            End With

            Return o
        Catch ex As Exception
            Throw New Exception(String.Format([GLOBAL].GetMinetraText("2024-02-14T15:35:54_1"), ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the value InsertinBook gives back. Id is not among the values sent, so its value on
    ''' the entity is not written. With no transaction the insert runs on its own connection, so it
    ''' cannot be rolled back together with other work.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_gMaestraObservaciones_Info, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            If EntityObject Is Nothing Then Throw New Exception([GLOBAL].GetMinetraText("2024-02-14T15:35:54_2"))

            If Transaction Is Nothing Then
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(Me.BookName, FillValues(EntityObject), Nothing, Me.ConnectionString())
            Else
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(Me.BookName, FillValues(EntityObject), Nothing, Transaction)
            End If
        Catch ex As Exception
            ' The message is written to the console before being rethrown. The original exception
            ' is not kept as an inner exception, only its Message text.
            Dim msg As String = String.Format([GLOBAL].GetMinetraText("2024-02-14T15:35:54_3"), ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as Insert, except the row to change is picked by EntityObject.Id, which is passed
    ''' separately from the value list.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_gMaestraObservaciones_Info, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            If EntityObject Is Nothing Then Throw New Exception([GLOBAL].GetMinetraText("2024-02-14T15:35:54_2"))

            If Transaction Is Nothing Then
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(Me.BookName, FillValues(EntityObject), Nothing, EntityObject.Id, Me.ConnectionString)
            Else
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(Me.BookName, FillValues(EntityObject), Nothing, EntityObject.Id, Transaction)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format([GLOBAL].GetMinetraText("2024-02-14T15:35:54_4"), ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Builds the column/value list shared by Insert and Update. UUID is typed Character and the
    ''' five observation fields BigText. The keys must match those in Fillobject so that a written
    ''' record reads back into the same properties.
    ''' </summary>
    Private Function FillValues(ByVal EntityObject As CLS_gMaestraObservaciones_Info) As List(Of CLS_FieldValues)
        Try
            Dim pListOfValues As New List(Of CLS_FieldValues)
            Dim DefaultDate As DateTime = New DateTime(1753, 1, 1)

            With EntityObject
                pListOfValues.Add(New CLS_FieldValues([GLOBAL].GetMinetraText("2024-02-14T15:35:57"), .UUID, ModEnums.FieldType.Character))
                pListOfValues.Add(New CLS_FieldValues([GLOBAL].GetMinetraText("2024-02-14T15:36:14"), .Observaciones1, ModEnums.FieldType.BigText))
                pListOfValues.Add(New CLS_FieldValues([GLOBAL].GetMinetraText("2024-02-14T15:36:14_1"), .Observaciones2, ModEnums.FieldType.BigText))
                pListOfValues.Add(New CLS_FieldValues([GLOBAL].GetMinetraText("2024-02-14T15:36:14_2"), .Observaciones3, ModEnums.FieldType.BigText))
                pListOfValues.Add(New CLS_FieldValues([GLOBAL].GetMinetraText("2024-02-14T15:36:14_3"), .Observaciones4, ModEnums.FieldType.BigText))
                pListOfValues.Add(New CLS_FieldValues([GLOBAL].GetMinetraText("2024-02-14T15:36:14_4"), .Observaciones5, ModEnums.FieldType.BigText))

            End With
            Return pListOfValues
        Catch ex As Exception
            Throw New Exception(String.Format([GLOBAL].GetMinetraText("2024-02-14T15:35:54_5"), ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' When a transaction is given, the table-name lookup also runs through it, so the whole read
    ''' sees that transaction's uncommitted state. Returns Nothing if no row has the UUID.
    ''' </summary>
    Public Function GetEntityObjectByUUID(ByVal UUID As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_gMaestraObservaciones_Info
        Try
            Dim maestra As New CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            Dim header As String
            If Transaction IsNot Nothing Then
                header = maestra.GetHeaderTableName(Me.BookName, Transaction)
            Else
                header = maestra.GetHeaderTableName(Me.BookName)
            End If

            If String.IsNullOrWhiteSpace(header) Then Throw New Exception(String.Format("No se pudo determinar la tabla del libro {0}", Me.BookName))

            ' Single quotes in the UUID are doubled so the value stays inside the SQL string
            ' literal. For example, ab'c becomes 'ab''c'.
            Dim sSQL As String = String.Format("select * from [{0}] where UUID = '{1}'", header, Replace(UUID, "'", "''"))
            Dim DTB As DataTable
            If Transaction Is Nothing Then
                DTB = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
            Else
                DTB = Transaction.ExecuteDatable(sSQL)
            End If
            If (DTB IsNot Nothing) AndAlso (DTB.Rows.Count > 0) Then
                Return Fillobject(DTB.Rows(0))
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception(String.Format([GLOBAL].GetMinetraText("2024-02-14T15:35:54_6"), ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetEntityObjectByUUID, this passes Transaction to GetHeaderTableName even when it is
    ''' Nothing.
    ''' </summary>
    Public Function GetObservacionesId(ByVal UUID As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            Dim maestra As New CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            Dim header As String = maestra.GetHeaderTableName(Me.BookName, Transaction)
            If String.IsNullOrWhiteSpace(header) Then Throw New Exception(String.Format("No se pudo determinar la tabla del libro {0}", Me.BookName))

            ' isnull turns a NULL Id into 0, so CInt never receives DBNull from a matched row. If
            ' the scalar comes back as Nothing, CInt also gives 0, so callers treat 0 as "not
            ' found".
            Dim sSQL As String = String.Format("select isnull(Id,0) from [{0}] where UUID = '{1}'", header, Replace(UUID, "'", "''"))
            Dim respuesta As Integer
            If Transaction IsNot Nothing Then
                respuesta = CInt(Transaction.ExecuteScalar(sSQL))
            Else
                respuesta = CInt(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sSQL, ConnectionString))
            End If
            Return respuesta
        Catch ex As Exception
            Throw New Exception(String.Format([GLOBAL].GetMinetraText("2024-02-14T15:35:53"), ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' An empty or blank UUID raises an error, which the catch below rewraps. A missing header
    ''' table returns False instead of throwing, unlike the other lookups.
    ''' </summary>
    Public Function ComprobanteTienePago(ByVal UUID As String) As Boolean
        Try

            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception([GLOBAL].GetMinetraText("2024-02-14T15:35:33"))
            End If

            Dim maestra As New CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
            }
            Dim header As String = maestra.GetHeaderTableName(Me.BookName)
            If String.IsNullOrWhiteSpace(header) Then
                Return False
            End If

            ' Convert.ToString turns a DBNull or Nothing result into an empty string, so a missing
            ' row or an empty flag falls through to False.
            Dim Result As String = Convert.ToString(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("select top 1 PagoEfectuadoSN from [{0}] where UUID = '{1}'", header, Replace(UUID, "'", "''")), ConnectionString))
            If Not String.IsNullOrWhiteSpace(Result) Then
                ' The flag is trimmed and upper-cased before comparison. The two looked-up texts
                ' therefore match only if they are themselves in upper case without surrounding
                ' spaces. Either match means paid.
                Result = Result.Trim.ToUpper
                If Result = [GLOBAL].GetMinetraText("2024-02-14T15:35:32") Then
                    Return True
                End If
                If Result = [GLOBAL].GetMinetraText("2024-02-14T15:35:32_1") Then
                    Return True
                End If
            End If

            Return False
        Catch ex As Exception
            Throw New Exception(String.Format([GLOBAL].GetMinetraText("2024-02-14T15:35:53_1"), ex.Message))
        End Try

    End Function

End Class
End Namespace
