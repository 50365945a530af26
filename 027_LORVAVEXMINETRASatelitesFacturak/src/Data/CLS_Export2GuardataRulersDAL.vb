' Reads and writes the single row of import path settings (error, processed and XML paths) kept in
' the book named by m_BookName, mapping it to and from CLS_GeneralConfigInfo. The constructor
' resolves the physical table name once, using the system connection string. Every later method
' checks that name and returns Nothing, 0 or False when it is empty, so without a system
' connection string all calls do nothing. Reads go through SqlHelper with a built SELECT, while
' Insert and Update pass field/value lists to the eBOOK book functions. Any failure is rethrown as
' a new Exception that carries only the original message.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace Data
    Public Class CLS_Export2GuardataRulersDAL

        ''' <summary>
        ''' Book key used both to look up the header table name and as the target of the book insert
        ''' and update calls.
        ''' </summary>
        Public Const m_BookName As String = "gExportatinRulers"
        ''' <summary>
        ''' Physical table name. It stays empty unless the constructor resolved it, and every data
        ''' method is gated on it.
        ''' </summary>
        Dim _TableName As String = String.Empty
        Dim _ConnectionString As String

        Public Sub New()
            ' Without a system connection string, neither ConnectionString nor _TableName is set,
            ' which leaves the instance inert.
            If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                ' This check is always true here because the field starts as String.Empty, so the
                ' lookup runs once per instance.
                If String.IsNullOrWhiteSpace(_TableName) Then
                    Dim MaestraLayer As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = _ConnectionString}
                    _TableName = MaestraLayer.GetHeaderTableName(m_BookName)
                End If
            End If
        End Sub

        Public Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' A DBNull column leaves the matching property at its default. A missing column raises an
        ''' exception, which is rethrown with its message only.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_GeneralConfigInfo
            Try
                Dim GeneralConfigInfo As New CLS_GeneralConfigInfo()
                With GeneralConfigInfo
                    If (Not IsDBNull(Row.Item("Id"))) Then .Id = Row.Item("Id")
                    If (Not IsDBNull(Row.Item("ImportErrorPath"))) Then .ImportErrorPath = Row.Item("ImportErrorPath")
                    If (Not IsDBNull(Row.Item("ImportProcesedPath"))) Then .ImportProcesedPath = Row.Item("ImportProcesedPath")
                    If (Not IsDBNull(Row.Item("ImportXmlPath"))) Then .ImportXmlPath = Row.Item("ImportXmlPath")
                End With
                Return GeneralConfigInfo
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Loads every row of the table but maps only the first. Returns Nothing when the table
        ''' name is unresolved or the table has no rows.
        ''' </summary>
        Public Function GetEntityObjects() As CLS_GeneralConfigInfo
            Try

                If (Not String.IsNullOrEmpty((Me._TableName))) Then
                    Dim table As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable((String.Format("Select * from {0} ", Me._TableName)), Me.ConnectionString)
                    If ((Not table Is Nothing) AndAlso (table.Rows.Count > 0)) Then
                        Return Me.GetEntityObjects(table.Rows(0))
                    End If
                End If
                Return Nothing
            Catch exception As Exception

                Throw New Exception(exception.Message)

            End Try

        End Function

        ''' <summary>
        ''' Id is not sent, so the key is left to the book layer. The result is whatever
        ''' InsertinBook returns, or 0 when the entity is Nothing or no table name was resolved.
        ''' </summary>
        Public Function Insert(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo) As Integer
            Try
                If (Not GeneralConfigInfo Is Nothing) Then
                    With GeneralConfigInfo
                        Dim lst_Param As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        lst_Param.Add(New CLS_FieldValues("ImportErrorPath", .ImportErrorPath))
                        lst_Param.Add(New CLS_FieldValues("ImportProcesedPath", .ImportProcesedPath))
                        lst_Param.Add(New CLS_FieldValues("ImportXmlPath", .ImportXmlPath))
                        If Not String.IsNullOrWhiteSpace(Me._TableName) Then
                            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookName, lst_Param, Nothing, Me.ConnectionString)
                        End If
                    End With
                End If
                Return 0
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Uses the same field list as Insert, with the entity's Id selecting the record to change.
        ''' Returns 0 for Nothing input or an unresolved table.
        ''' </summary>
        Public Function Update(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo) As Integer
            Try
                If (Not GeneralConfigInfo Is Nothing) Then
                    With GeneralConfigInfo
                        Dim lst_Param As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        lst_Param.Add(New CLS_FieldValues("ImportErrorPath", .ImportErrorPath))
                        lst_Param.Add(New CLS_FieldValues("ImportProcesedPath", .ImportProcesedPath))
                        lst_Param.Add(New CLS_FieldValues("ImportXmlPath", .ImportXmlPath))
                        If Not String.IsNullOrWhiteSpace(Me._TableName) Then
                            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName, lst_Param, Nothing, .Id, Me._ConnectionString)
                        End If
                    End With
                End If
                Return 0
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                ' The batch deletes by Id and then selects @@ROWCOUNT, so the scalar is the number
                ' of rows removed: 1 for an existing Id, 0 for an unknown one.
                If (Not String.IsNullOrEmpty((Me._TableName))) Then Return CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(String.Format("Delete from {0} where Id = {1}; Select @@ROWCOUNT", Me._TableName, Id), Me.ConnectionString, 0))
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return 0


        End Function

        ''' <summary>
        ''' Returns True only when the table name is known and the table has no rows. An unresolved
        ''' table name yields False, the same as a populated table.
        ''' </summary>
        Public Function IsGeneralConfigEmpty() As Boolean
            Dim table As DataTable
            Try
                If Not String.IsNullOrEmpty(Me._TableName) Then
                    table = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable((String.Format("Select * from {0} ", Me._TableName)), Me.ConnectionString)
                    If ((Not table Is Nothing) AndAlso (table.Rows.Count > 0)) Then
                        Return False
                    End If
                    Return True
                End If
            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try
            Return False


        End Function

    End Class

End Namespace
