' Loads and saves rows that link a master UUID to related UUIDs under an operation id, converting
' between table rows and CLS_UUIDRelacionadoCFDI_Info entities. Every read and write first asks
' CLS_MAESTRA, using this instance's connection string, for the header table registered under the
' book name; when none comes back, the reads return an empty list or Nothing and the writes return
' 0. Reads select rows whose Id is positive and turn each one into an entity through the DataRow
' overload of GetEntityObjects. Insert and Update hand field/value lists to the book functions
' keyed by the book name, while Delete negates the Id in place so the row drops out of later
' reads. Every error is rethrown as a plain Exception that carries only the original message.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer
Public Class CLS_UUIDRelacionadoCFDI_DAL


    ''' <summary>
    ''' Key used both to look up the header table in CLS_MAESTRA and to address the book in
    ''' InsertinBook and UpdateinBook.
    ''' </summary>
    Public Const m_BookName As String = "UUIDRelacionadoCFDI"
    ''' <summary>
    ''' Overwritten by every data method before use, so it only ever holds the most recent lookup;
    ''' all calls on one instance share this field.
    ''' </summary>
    Private HeaderTableName As String = String.Empty
    ''' <summary>
    ''' Supplies the column names used in every SQL statement and every row lookup; exposed through
    ''' FieldName.
    ''' </summary>
    Private m_fieldNames = New EntityObjects.CLS_UUIDRelacionadoCFDI_Info.FieldNames()
    Private m_ConnectionString As String


    Public Sub New(Optional ConnectionString As String = "")
        ' An empty or whitespace argument, including the default, falls back to the global system
        ' connection string.
        If Not String.IsNullOrWhiteSpace(ConnectionString) Then
            Me.ConnectionString = ConnectionString
        Else
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set(value As String)
            m_ConnectionString = value
        End Set
    End Property

    Public Overridable ReadOnly Property FieldName As EntityObjects.CLS_UUIDRelacionadoCFDI_Info.FieldNames
        Get
            Return m_fieldNames
        End Get
    End Property

    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_BookName
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el objeto de acuerdo con la fila contenida en el DataRow obtenido
    ''' </summary>
    ''' <returns>Entidad de configuración</returns>
    Public Function GetEntityObjects(Row As DataRow) As EntityObjects.CLS_UUIDRelacionadoCFDI_Info

        ' Each column that is NULL gets a default, 0 for numeric fields and an empty string for
        ' text, so a row whose UUIDRelacionado is NULL yields an entity with UUIDRelacionado = "".
        ' The row must contain all six named columns, otherwise the indexer throws and the error
        ' is rewrapped below.
        Try

            Dim Obj As New EntityObjects.CLS_UUIDRelacionadoCFDI_Info
            With Obj
                If Not IsDBNull(Row(FieldName.Id)) Then
                    .Id = Row(FieldName.Id)
                Else
                    .Id = 0
                End If
                If Not IsDBNull(Row(FieldName.IdTipo)) Then
                    .IdTipo = Row(FieldName.IdTipo)
                Else
                    .IdTipo = 0
                End If
                If Not IsDBNull(Row(FieldName.TipoRelacion)) Then
                    .TipoRelacion = Row(FieldName.TipoRelacion)
                Else
                    .TipoRelacion = ""
                End If
                If Not IsDBNull(Row(FieldName.UUIDMaestra)) Then
                    .UUIDMaestra = Row(FieldName.UUIDMaestra)
                Else
                    .UUIDMaestra = ""
                End If
                If Not IsDBNull(Row(FieldName.IdOperacion)) Then
                    .IdOperacion = Row(FieldName.IdOperacion)
                Else
                    .IdOperacion = 0
                End If
                If Not IsDBNull(Row(FieldName.UUIDRelacionado)) Then
                    .UUIDRelacionado = Row(FieldName.UUIDRelacionado)
                Else
                    .UUIDRelacionado = ""
                End If


            End With

            Return Obj

        Catch Ex As Exception

            ' Callers receive a new plain Exception with the same message, not the original
            ' exception type.
            Throw New Exception(Ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Devuelve una lista con todos los objetos que cumplen los valores
    ''' de acuerdo con la configuración realizada 
    ''' </summary>
    ''' <returns>Las entidades que cumplen con las condiciones solicitadas.</returns>
    Public Function GetEntityObjects(ByVal IdOperacion As Integer) As List(Of EntityObjects.CLS_UUIDRelacionadoCFDI_Info)
        Try
            Dim List As New List(Of EntityObjects.CLS_UUIDRelacionadoCFDI_Info)
            Dim Maestra As New CLS_MAESTRA
            Maestra.ConnectionString = m_ConnectionString
            HeaderTableName = Maestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' The operation id is formatted straight into the SQL text as an integer, so
                ' IdOperacion 42 produces a filter ending in "= 42". The Id > 0 condition hides
                ' rows that Delete has negated.
                Dim Sentence As String = String.Format("SELECT * FROM {0} WHERE {1} > 0 AND {2} = {3}", HeaderTableName, FieldName.Id,
                                                       FieldName.IdOperacion, IdOperacion)
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(Sentence, ConnectionString, 0)
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    For Each Row As DataRow In DT.Rows
                        List.Add(GetEntityObjects(Row))
                    Next
                End If
            End If
            ' This overload returns an empty list when the table is unknown or nothing matches,
            ' unlike the parameterless overload, which returns Nothing.
            Return List
        Catch Ex As Exception
            Throw New Exception(Ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Devuelve una lista con todos los objetos que cumplen los valores
    ''' de acuerdo con la configuración realizada 
    ''' </summary>
    ''' <returns>Las entidades que cumplen con las condiciones solicitadas.</returns>
    Public Function GetEntityObjects() As List(Of EntityObjects.CLS_UUIDRelacionadoCFDI_Info)

        Try

            Dim Maestra As New CLS_MAESTRA
            Maestra.ConnectionString = m_ConnectionString
            HeaderTableName = Maestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then

                ' Same positive-Id filter as the operation overload, but with no operation
                ' condition, so it returns every live row in the book.
                Dim Sentence As String = String.Format("SELECT * FROM {0} WHERE {1} > 0", HeaderTableName,
                                                       FieldName.Id)
                Dim DT As DataTable = SqlHelper.ExecuteDatatable(Sentence, ConnectionString)
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    Dim L As New List(Of EntityObjects.CLS_UUIDRelacionadoCFDI_Info)
                    For Each Row As DataRow In DT.Rows
                        L.Add(GetEntityObjects(Row))
                    Next

                    Return L
                End If
            End If
        Catch Ex As Exception
            Throw New Exception(Ex.Message)
        End Try
        ' Reached when no header table is registered or the query yields no rows, so callers must
        ' handle Nothing rather than an empty list.
        Return Nothing
    End Function

    ''' <summary>
    ''' Realiza la inserción en la Base de datos
    ''' </summary>
    ''' <param name="UUIDRelacionadoCFDIInfo">Entidad de configuración insertar</param>
    Public Function Insert(UUIDRelacionadoCFDIInfo As EntityObjects.CLS_UUIDRelacionadoCFDI_Info) As Integer
        Try
            If UUIDRelacionadoCFDIInfo IsNot Nothing Then
                With UUIDRelacionadoCFDIInfo
                    ' Id is left out of the list, and only the two integer fields are tagged
                    ' Digit; the three text fields use the constructor without a type.
                    Dim FieldValues As New List(Of CLS_FieldValues)

                    FieldValues.Add(New CLS_FieldValues(FieldName.IdTipo, .IdTipo, eBOOK.DataLayer.ModEnums.FieldType.Digit))
                    FieldValues.Add(New CLS_FieldValues(FieldName.TipoRelacion, .TipoRelacion))
                    FieldValues.Add(New CLS_FieldValues(FieldName.UUIDMaestra, .UUIDMaestra))
                    FieldValues.Add(New CLS_FieldValues(FieldName.IdOperacion, .IdOperacion, eBOOK.DataLayer.ModEnums.FieldType.Digit))
                    FieldValues.Add(New CLS_FieldValues(FieldName.UUIDRelacionado, .UUIDRelacionado))

                    Dim Maestra As New CLS_MAESTRA
                    Maestra.ConnectionString = m_ConnectionString
                    HeaderTableName = Maestra.GetHeaderTableName(BookName)
                    ' The table lookup only gates the call: InsertinBook itself receives the book
                    ' name, not HeaderTableName.
                    If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                        Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldValues,, ConnectionString)
                    End If
                End With
            End If
        Catch Ex As Exception
            Throw New Exception(Ex.Message)
        End Try

        ' Nothing converted to Integer is 0, returned for a null entity or when no header table is
        ' registered.
        Return Nothing
    End Function

    ''' <summary>
    ''' Realiza la modificación en la Base de datos
    ''' </summary>
    ''' <param name="UUIDRelacionadoCFDIInfo">Objeto actualizar</param>
    Public Function Update(UUIDRelacionadoCFDIInfo As EntityObjects.CLS_UUIDRelacionadoCFDI_Info) As Integer
        Try
            If UUIDRelacionadoCFDIInfo IsNot Nothing Then
                With UUIDRelacionadoCFDIInfo
                    Dim FieldValues As New List(Of CLS_FieldValues)

                    FieldValues.Add(New CLS_FieldValues(FieldName.IdTipo, .IdTipo, eBOOK.DataLayer.ModEnums.FieldType.Digit))
                    FieldValues.Add(New CLS_FieldValues(FieldName.TipoRelacion, .TipoRelacion))
                    FieldValues.Add(New CLS_FieldValues(FieldName.UUIDMaestra, .UUIDMaestra))
                    FieldValues.Add(New CLS_FieldValues(FieldName.IdOperacion, .IdOperacion, eBOOK.DataLayer.ModEnums.FieldType.Digit))
                    FieldValues.Add(New CLS_FieldValues(FieldName.UUIDRelacionado, .UUIDRelacionado))

                    Dim Maestra As New CLS_MAESTRA
                    Maestra.ConnectionString = m_ConnectionString
                    HeaderTableName = Maestra.GetHeaderTableName(BookName)
                    ' The target row is chosen by the entity's Id, so an entity built from a NULL
                    ' Id (mapped to 0) does not point at a positive-Id row.
                    If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                        Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldValues, , UUIDRelacionadoCFDIInfo.Id, ConnectionString)
                    End If
                End With
            End If
        Catch Ex As Exception
            Throw New Exception(Ex.Message)
        End Try

        ' Returns 0 under the same conditions as Insert.
        Return Nothing
    End Function


    ''' <summary>
    ''' Removes a row logically rather than physically, by negating its Id, so the row stays in the
    ''' table but no longer passes the Id &gt; 0 reads.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Try
            Dim Maestra As New CLS_MAESTRA
            Maestra.ConnectionString = m_ConnectionString
            HeaderTableName = Maestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' The UPDATE flips the sign of the matching Id, and SELECT @@RowCount returns how
                ' many rows it changed. Deleting Id 15 turns it into -15 and returns 1. A second
                ' Delete(15) finds no row and returns 0. Passing -15 would turn the row back into
                ' 15.
                Dim Sentencia As String = String.Format("UPDATE {0} SET {1} = ({2} * -1) WHERE {3} = {4}; SELECT @@RowCount ",
                                                         HeaderTableName, FieldName.Id, FieldName.Id, FieldName.Id, Id)
                Return SqlHelper.ExecuteScalar(Sentencia, ConnectionString, 0)
            End If
        Catch Ex As Exception
            Throw New Exception(Ex.Message)
        End Try
        ' Returns 0 when no header table is registered for the book.
        Return Nothing
    End Function

End Class

End Namespace
