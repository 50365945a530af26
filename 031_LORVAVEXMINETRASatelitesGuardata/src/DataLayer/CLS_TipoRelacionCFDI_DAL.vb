' Reads and writes records of the "TipoRelacionCFDI" book, which link a type, a master UUID and an
' operation id. Every data method first resolves the physical table name through
' CLS_MAESTRA.GetHeaderTableName(BookName) and stores it in the shared HeaderTableName field. It
' then builds SQL or field lists using the column names in FieldName. Reads map each returned
' DataRow through GetEntityObjects(Row). Delete hides a row by negating its Id, and the reads keep
' only rows whose Id is greater than zero, so hidden rows drop out of both reads.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace DataLayer
    Public Class CLS_TipoRelacionCFDI_DAL
        ''' <summary>
        ''' Book key passed to CLS_MAESTRA for the table-name lookup and straight to
        ''' Functions.InsertinBook/UpdateinBook, which take the book name rather than the table
        ''' name.
        ''' </summary>
        Public Const m_BookName As String = "TipoRelacionCFDI"

#Region " Variables "
        ''' <summary>
        ''' Overwritten at the start of every data method, so between calls it only reflects the
        ''' most recent lookup.
        ''' </summary>
        Private HeaderTableName As String = String.Empty
        ''' <summary>
        ''' Single source of the column names used in both the SQL text and the field lists, so a
        ''' renamed column changes in one place.
        ''' </summary>
        Private m_fieldNames As New CLS_TipoRelacionCFDI_Info.FieldNames
        Private m_ConnectionString As String
#End Region

#Region " Propiedades "
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        Public Overridable ReadOnly Property FieldName() As CLS_TipoRelacionCFDI_Info.FieldNames
            Get
                Return m_fieldNames
            End Get
        End Property

        Public Overridable ReadOnly Property [BookName]() As String
            Get
                Return m_BookName
            End Get
        End Property
#End Region

#Region " Constructores "

        ''' <summary>
        ''' An omitted, empty or whitespace-only argument falls back to the global system connection
        ''' string, so ConnectionString is set whichever way the object is built.
        ''' </summary>
        Public Sub New(Optional ByVal ConnectionString As String = "")
            If Not String.IsNullOrWhiteSpace(ConnectionString) Then
                Me.ConnectionString = ConnectionString
            Else
                Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub
#End Region

#Region " Funciones Publicas "

        ''' <summary>
        ''' Maps one row to an info object, replacing each DBNull with 0 for numeric fields or ""
        ''' for text fields. For example, a row whose UUIDMaestra is DBNull yields UUIDMaestra = "".
        ''' The other GetEntityObjects overloads reuse it for every row.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_TipoRelacionCFDI_Info
            Try
                Dim itemInfo As New CLS_TipoRelacionCFDI_Info()

                With itemInfo
                    If Not IsDBNull(Row(FieldName.Id)) Then .Id = Row.Item(FieldName.Id) Else .Id = 0
                    If Not IsDBNull(Row(FieldName.Tipo)) Then .Tipo = Row.Item(FieldName.Tipo) Else .Tipo = ""
                    If Not IsDBNull(Row(FieldName.UUIDMaestra)) Then .UUIDMaestra = Row.Item(FieldName.UUIDMaestra) Else .UUIDMaestra = ""
                    If Not IsDBNull(Row(FieldName.IdOperacion)) Then .IdOperacion = Row.Item(FieldName.IdOperacion) Else .IdOperacion = 0
                End With

                Return itemInfo
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns an empty list, never Nothing, when the table name is not found or no rows match.
        ''' IdOperacion is formatted straight into the SQL text, so for 7 the condition ends with "=
        ''' 7".
        ''' </summary>
        Public Function GetEntityObjects(ByVal IdOperacion As Integer) As List(Of CLS_TipoRelacionCFDI_Info)
            Try
                Dim infoList As New List(Of CLS_TipoRelacionCFDI_Info)
                Dim maestra As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                HeaderTableName = maestra.GetHeaderTableName([BookName])

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' The Id > 0 condition drops rows that Delete has negated.
                    Dim SQL As String = String.Format("SELECT * FROM {0} WHERE {1} > 0 AND {2} = {3}", HeaderTableName, FieldName.Id, FieldName.IdOperacion, IdOperacion)
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString, 0)

                    If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                        For Each row As DataRow In dt.Rows
                            infoList.Add(GetEntityObjects(row))
                        Next
                    End If
                End If

                Return infoList
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Unlike the IdOperacion overload, this returns Nothing rather than an empty list when the
        ''' table is not found or has no live rows. Callers must check for Nothing before iterating.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of CLS_TipoRelacionCFDI_Info)
            Try
                Dim maestra As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                HeaderTableName = maestra.GetHeaderTableName([BookName])

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim SQL As String = String.Format("SELECT * FROM {0} WHERE {1} > 0", HeaderTableName, FieldName.Id)
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

                    If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                        Dim infoList As New List(Of CLS_TipoRelacionCFDI_Info)
                        For Each row As DataRow In dt.Rows
                            infoList.Add(GetEntityObjects(row))
                        Next
                        Return infoList
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Id is not among the fields sent. The table-name lookup only decides whether InsertinBook
        ''' is called at all, since InsertinBook receives BookName itself.
        ''' </summary>
        Public Function Insert(ByVal TipoRelacionCFDIInfo As CLS_TipoRelacionCFDI_Info) As Integer
            Try
                If Not TipoRelacionCFDIInfo Is Nothing Then
                    With TipoRelacionCFDIInfo
                        Dim Fields As New List(Of CLS_FieldValues)
                        Fields.Add(New CLS_FieldValues(FieldName.Tipo, .Tipo, ModEnums.FieldType.Varchar))
                        Fields.Add(New CLS_FieldValues(FieldName.UUIDMaestra, .UUIDMaestra, ModEnums.FieldType.Varchar))
                        Fields.Add(New CLS_FieldValues(FieldName.IdOperacion, .IdOperacion, ModEnums.FieldType.Long))

                        Dim maestra As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                        HeaderTableName = maestra.GetHeaderTableName([BookName])
                        If Not String.IsNullOrWhiteSpace(HeaderTableName) Then Return Functions.InsertinBook([BookName], Fields, Nothing, Me.ConnectionString)
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Sends the same three fields as Insert and passes the object's Id separately as the key
        ''' of the row to change.
        ''' </summary>
        Public Function Update(ByVal TipoRelacionCFDIInfo As CLS_TipoRelacionCFDI_Info) As Integer
            Try
                If Not TipoRelacionCFDIInfo Is Nothing Then
                    With TipoRelacionCFDIInfo
                        Dim Fields As New List(Of CLS_FieldValues)
                        Fields.Add(New CLS_FieldValues(FieldName.Tipo, .Tipo, ModEnums.FieldType.Varchar))
                        Fields.Add(New CLS_FieldValues(FieldName.UUIDMaestra, .UUIDMaestra, ModEnums.FieldType.Varchar))
                        Fields.Add(New CLS_FieldValues(FieldName.IdOperacion, .IdOperacion, ModEnums.FieldType.Long))

                        Dim maestra As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                        HeaderTableName = maestra.GetHeaderTableName([BookName])
                        If Not String.IsNullOrWhiteSpace(HeaderTableName) Then Return Functions.UpdateinBook([BookName], Fields, Nothing, TipoRelacionCFDIInfo.Id, Me.ConnectionString)
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                Dim maestra As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                HeaderTableName = maestra.GetHeaderTableName([BookName])
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim SQL As String = String.Format("UPDATE {0} SET {1} = ({2} * -1) WHERE {3} = {4}; SELECT @@RowCount ", HeaderTableName, FieldName.Id, FieldName.Id, FieldName.Id, Id)
                    Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(SQL, Me.ConnectionString, 0)
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region

    End Class
End Namespace
