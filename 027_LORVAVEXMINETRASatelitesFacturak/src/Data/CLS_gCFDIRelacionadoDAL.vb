' Reads, inserts, updates and deletes records of the "gCFDIRelacionado" book, where each record
' pairs a UUID with an OperacionId. Reads and deletes first resolve the physical table name
' through CLS_MAESTRA and then run SQL text built with that name. Inserts and updates instead hand
' a list of field values to the shared book functions, keyed by book name. Every read row becomes
' an entity through getObjectDataFromDataRow, which uses the column names from FieldNames.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace Data
    Public Class CLS_gCFDIRelacionadoDAL
        Inherits [CLS_BaseDataObject]

        ''' <summary>
        ''' The same name serves both for looking up the header table and as the book key for
        ''' InsertinBook and UpdateinBook.
        ''' </summary>
        Public Const m_BookName As String = "gCFDIRelacionado"

        Public Overridable ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        Private m_FieldNames As Object = New CLS_gCFDIRelacionadoInfo.FieldNames
        Public Overridable ReadOnly Property FieldName() As CLS_gCFDIRelacionadoInfo.FieldNames
            Get
                Return m_FieldNames
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string when the global CONFIG is Nothing or ConnectionString is empty.
        ''' Callers read an empty result as "no table" and skip their query.
        ''' </summary>
        Private Function getHeaderTableName(ByVal bookName As String) As String
            Dim retval As String = String.Empty
            If Not LORVAVEX.EVRERA.[GLOBAL].CONFIG Is Nothing Then
                If Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim al As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    retval = al.GetHeaderTableName(bookName)
                End If
            End If
            Return retval
        End Function

        ''' <summary>
        ''' Yields an empty list when the table cannot be resolved or no row matches. For
        ''' OperacionId 7 the query ends in WHERE [OperacionId] = 7, and each returned row adds one
        ''' entity.
        ''' </summary>
        Public Function GetEntityObjects(ByVal OperacionId As Integer) As List(Of CLS_gCFDIRelacionadoInfo)
            Dim dt As New DataTable
            Dim lst As New List(Of CLS_gCFDIRelacionadoInfo)
            Try
                Dim ht As String = Me.getHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(ht) Then
                    Dim sqlstmt As String = String.Format("SELECT * FROM {0} WHERE [OperacionId] = {1}", ht, OperacionId)
                    dt = ExecuteDatatable(sqlstmt, Nothing, Nothing)
                    If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                        For Each dr As DataRow In dt.Rows
                            lst.Add(getObjectDataFromDataRow(dr))
                        Next
                    End If
                End If
                Return lst
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing for a Nothing row. Otherwise it copies Id, UUID and OperacionId straight
        ''' from the columns named by FieldName.
        ''' </summary>
        Private Function getObjectDataFromDataRow(ByVal dr As DataRow) As CLS_gCFDIRelacionadoInfo
            Dim entity As CLS_gCFDIRelacionadoInfo = Nothing
            If Not dr Is Nothing Then
                entity = New CLS_gCFDIRelacionadoInfo
                entity.Id = dr.Item(FieldName.Id)
                entity.UUID = dr.Item(FieldName.UUID)
                entity.OperacionId = dr.Item(FieldName.OperacionId)
            End If
            Return entity
        End Function

        ''' <summary>
        ''' Id is not among the fields sent, so only OperacionId and UUID are written. The result is
        ''' whatever InsertinBook returns.
        ''' </summary>
        Public Function Insert(ByVal gCFDIRelacionado As CLS_gCFDIRelacionadoInfo) As Integer
            Try
                Dim Fields As New List(Of CLS_FieldValues)
                With gCFDIRelacionado
                    Fields.Add(New CLS_FieldValues(FieldName.OperacionId, .OperacionId, [ModEnums].FieldType.Numerico))
                    Fields.Add(New CLS_FieldValues(FieldName.UUID, .UUID, [ModEnums].FieldType.Texto))
                End With
                Return Functions.InsertinBook(BookName, Fields, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function Update(ByVal gCFDIRelacionado As CLS_gCFDIRelacionadoInfo) As Integer
            Try
                Dim Fields As New List(Of CLS_FieldValues)
                With gCFDIRelacionado
                    Fields.Add(New CLS_FieldValues(FieldName.Id, .Id, [ModEnums].FieldType.Numerico))
                    Fields.Add(New CLS_FieldValues(FieldName.OperacionId, .OperacionId, [ModEnums].FieldType.Numerico))
                    Fields.Add(New CLS_FieldValues(FieldName.UUID, .UUID, [ModEnums].FieldType.Texto))
                End With
                ' Reports success as the entity's own Id and failure as 0. For example, Id 12 with
                ' at least one updated row returns 12.
                Return IIf(Functions.UpdateinBook(BookName, Fields, Nothing, gCFDIRelacionado.Id, ConnectionString) > 0, gCFDIRelacionado.Id, 0)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function DeleteByOperacionId(ByVal Id As Integer) As Integer
            Try
                Dim ht As String = Me.getHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(ht) Then
                    Return SqlHelper.ExecuteScalar(String.Format("DELETE FROM {0} WHERE [OperacionId] = {1}; SELECT @@ROWCOUNT", ht, Id), ConnectionString, 0)
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return 0
        End Function

    End Class
End Namespace
