' Stores and reads payment-status records, each a name and a description, in the book identified
' by m_BookNamePrefix. Writes go through Functions.InsertinBook and UpdateinBook as lists of field
' values. Reads resolve the book's header table through CLS_MAESTRA and query it with SqlHelper
' using ConnectionString. GetentityObject(Row) turns each returned row into a
' ClS_EstatusPagadoInfo, and InstallDefaultValues uses the list read to seed three statuses into
' an empty table.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Public Class ClS_EstatusPagadoDAL


    ''' <summary>
    ''' The same key goes to the book insert and update functions and to CLS_MAESTRA to find the
    ''' header table, so reads and writes reach the same book.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "Estatus Pagado"

    Private _ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
        End Set
    End Property


    ''' <summary>
    ''' The connection string is copied from the global config only when the config exists and its
    ''' value is non-empty; otherwise it stays Nothing until the property is set.
    ''' </summary>
    Public Sub New()
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                _ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only Nombre and Descripcion are sent, both as CHAR, and Id is not, so the record number
    ''' comes from the book; InsertinBook's integer is passed straight back. Any failure reaches the
    ''' caller as a new Exception holding only the original message.
    ''' </summary>
    Public Function Insert(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer
        Try

            Dim FieldValues As New List(Of CLS_FieldValues)

            With EstatusPagadoInfo
                FieldValues.Add(New CLS_FieldValues(ClS_EstatusPagadoInfo.DataBaseFieldNames.Nombre, .Nombre, ModEnums.FieldType.CHAR))
                FieldValues.Add(New CLS_FieldValues(ClS_EstatusPagadoInfo.DataBaseFieldNames.Descripcion, .Descripcion, ModEnums.FieldType.CHAR))
            End With

            Return Functions.InsertinBook(ClS_EstatusPagadoDAL.m_BookNamePrefix, FieldValues, Nothing)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function Update(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer
        Try

            Dim FieldValues As New List(Of CLS_FieldValues)

            With EstatusPagadoInfo
                FieldValues.Add(New CLS_FieldValues(ClS_EstatusPagadoInfo.DataBaseFieldNames.Nombre, .Nombre, ModEnums.FieldType.CHAR))
                FieldValues.Add(New CLS_FieldValues(ClS_EstatusPagadoInfo.DataBaseFieldNames.Descripcion, .Descripcion, ModEnums.FieldType.CHAR))
            End With

            ' The record to change is chosen by Id, so the info object must carry the Num_Doc of a
            ' row read earlier.
            Return Functions.UpdateinBook(ClS_EstatusPagadoDAL.m_BookNamePrefix, FieldValues, Nothing, EstatusPagadoInfo.Id)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for a null row and also when any lookup or conversion throws, for example on
    ''' a missing column. A DBNull column leaves its property at the default: Nothing for text, 0
    ''' for Id.
    ''' </summary>
    Public Function GetentityObject(ByVal Row As DataRow) As ClS_EstatusPagadoInfo
        Try
            If Row IsNot Nothing Then
                Dim oentity As New ClS_EstatusPagadoInfo
                With oentity
                    If Not IsDBNull(Row(ClS_EstatusPagadoInfo.DataBaseFieldNames.Descripcion)) Then .Descripcion = CStr(Row(ClS_EstatusPagadoInfo.DataBaseFieldNames.Descripcion))
                    If Not IsDBNull(Row(ClS_EstatusPagadoInfo.DataBaseFieldNames.Nombre)) Then .Nombre = CStr(Row(ClS_EstatusPagadoInfo.DataBaseFieldNames.Nombre))
                    If Not IsDBNull(Row(ClS_EstatusPagadoInfo.DataBaseFieldNames.Id)) Then .Id = CInt(Row(ClS_EstatusPagadoInfo.DataBaseFieldNames.Id))
                End With
                Return oentity
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Function GetentityObject() As List(Of ClS_EstatusPagadoInfo)
        Try
            Dim TableName As String = New CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Dim ObjectList As New List(Of ClS_EstatusPagadoInfo)

            ' Every row of the header table is mapped, so a row that fails conversion adds a
            ' Nothing entry to the list instead of stopping the loop.
            For Each Row As DataRow In SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", TableName), ConnectionString).Rows
                ObjectList.Add(GetentityObject(Row))
            Next

            Return ObjectList

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function InstallDefaultValues() As Boolean
        Try
            ' This call either returns a list or throws, so seeding runs only when the header
            ' table has no rows. A table with any rows is left untouched, and True is still
            ' returned.
            Dim Entities As List(Of ClS_EstatusPagadoInfo) = GetentityObject()
            If Entities Is Nothing Or Entities.Count <= 0 Then

                Entities = New List(Of ClS_EstatusPagadoInfo)
                Dim Entity As New ClS_EstatusPagadoInfo
                Entity.Nombre = "PREPAGO"
                Entity.Descripcion = "La factura se encuentra prepagada"
                Entities.Add(Entity)
                Entity = New ClS_EstatusPagadoInfo
                Entity.Nombre = "POSTPAGO"
                Entity.Descripcion = "La factura se encuentra postpagada"
                Entities.Add(Entity)
                Entity = New ClS_EstatusPagadoInfo
                Entity.Nombre = "RETENCIÓN ISR"
                Entity.Descripcion = "La factura ha sido retenida por ISR"
                Entities.Add(Entity)

                For Each Item As ClS_EstatusPagadoInfo In Entities
                    Me.Insert(Item)
                Next
            End If
            Return True

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    Public Function GetEstadosPagado() As DataTable
        Try
            ' Unlike GetentityObject() and GetEstado, any failure here yields Nothing instead of
            ' an exception.
            Dim HeaderTableName As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", HeaderTableName), ConnectionString)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Function GetEstado(Id As Integer) As String
        Dim Respose As String = String.Empty
        Try
            Dim HeaderTableName As String = New CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            ' The integer Id is formatted straight into the filter, e.g. Id 2 gives "WHERE
            ' Num_Doc=2". When several rows match, the last row's Nombre is kept, and no match
            ' returns an empty string.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Num_Doc={1}", HeaderTableName, Id), ConnectionString)
            For Each Dr As DataRow In dt.Rows
                Respose = Dr("Nombre").ToString()
            Next
            Return Respose
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
