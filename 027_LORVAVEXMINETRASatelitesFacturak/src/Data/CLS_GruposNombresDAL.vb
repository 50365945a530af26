' Reads and writes group-name records (id, name, description, month, year) in a table whose
' physical name is looked up on each call from a book identifier through
' CLS_MAESTRA.GetHeaderTableName. Every public method first resolves that table name, then either
' builds SQL text with String.Format and runs it through SqlHelper, mapping each returned row with
' LoadEntityObject, or hands a list of CLS_FieldValues to Functions.InsertinBook or UpdateinBook.
' Lookups return Nothing when the table name is empty or no rows match. Any exception is rethrown
' as a new Exception that carries only the original message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Data

Public Class CLS_GruposNombresDAL

    ''' <summary>
    ''' Holds the same text as BookName. Insert uses it for both the lookup and the write, while
    ''' Update looks up through BookName and writes through this constant, so overriding BookName in
    ''' a subclass affects reads and Update's guard but not the book that gets written.
    ''' </summary>
    Public Const m_BookName As String = "gGruposNombre"

    ''' <summary>
    ''' Holds the last resolved table name. Every public method reassigns it before using it, so no
    ''' method depends on a value left by an earlier call.
    ''' </summary>
    Private DictionaryTableName As String = String.Empty

    ''' <summary>
    ''' Kept as Object and cast back by FieldName; its members supply the column keys used when
    ''' reading rows and building the month and year filters.
    ''' </summary>
    Private _FieldName As Object = New Entity.CLS_GruposNombresInfo.FieldNames

    Public Property ConnectionString() As String

    ''' <summary>
    ''' ConnectionString is set only when the global system connection string is non-blank;
    ''' otherwise it stays Nothing, and the overloads without a conn argument pass that Nothing on
    ''' to CLS_MAESTRA and SqlHelper.
    ''' </summary>
    Public Sub New()
        If (Not String.IsNullOrWhiteSpace(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)) Then
            Me.ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    Public Overridable ReadOnly Property BookName() As String
        Get
            Return "gGruposNombre"
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName() As Entity.CLS_GruposNombresInfo.FieldNames
        Get
            Return CType(_FieldName, Entity.CLS_GruposNombresInfo.FieldNames)
        End Get
    End Property

    ''' <summary>
    ''' Copies each column into the entity only when it is not DBNull, so a null column leaves that
    ''' property at its type default (0 or Nothing). A failed CInt or CStr conversion surfaces as
    ''' the rethrown exception.
    ''' </summary>
    Private Function LoadEntityObject(reader As DataRow) As Entity.CLS_GruposNombresInfo
        Try
            Dim DataEntity As New Entity.CLS_GruposNombresInfo

            With DataEntity
                If Not IsDBNull(reader.Item(FieldName.Id)) Then .Id = CInt(reader.Item(FieldName.Id))
                If Not IsDBNull(reader.Item(FieldName.Nombre)) Then .Nombre = CStr(reader.Item(FieldName.Nombre))
                If Not IsDBNull(reader.Item(FieldName.Descripcion)) Then .Descripcion = CStr(reader.Item(FieldName.Descripcion))
                If Not IsDBNull(reader.Item(FieldName.MesGrupo)) Then .MesGrupo = CInt(reader.Item(FieldName.MesGrupo))
                If Not IsDBNull(reader.Item(FieldName.AnioGrupo)) Then .AnioGrupo = CInt(reader.Item(FieldName.AnioGrupo))
            End With
            Return DataEntity

        Catch errorVariable As Exception
            Throw New Exception(errorVariable.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns every row, newest IDGRUPO first. When the table name is empty or the table has no
    ''' rows, the result is Nothing rather than an empty list, so callers must test for Nothing.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of Entity.CLS_GruposNombresInfo)
        Try
            Dim objBook As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            DictionaryTableName = objBook.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(DictionaryTableName) Then
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * FROM {0} Order by IDGRUPO DESC ", DictionaryTableName), Me.ConnectionString)
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Dim Collection As New List(Of Entity.CLS_GruposNombresInfo)

                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            For Each row As DataRow In dt.Rows
                                Collection.Add(LoadEntityObject(row))
                            Next
                            Return Collection
                        End If
                    End If
                End If
            End If
        Catch errorVariable As Exception
            Throw New Exception(errorVariable.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Id is formatted into the SQL as an Integer, so only its digits and sign reach the query.
    ''' Only the first returned row is mapped, and Nothing is returned when none match.
    ''' </summary>
    Public Function GetEntityObjects(Id As Integer) As Entity.CLS_GruposNombresInfo
        Try
            Dim objBook As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            DictionaryTableName = objBook.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(DictionaryTableName) Then
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * FROM {0} WHERE IdGrupo = {1} ", DictionaryTableName, Id), Me.ConnectionString)
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Return LoadEntityObject(dt.Rows(0))
                    End If
                End If
            End If
        Catch errorVariable As Exception
            Throw New Exception(errorVariable.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as the single-id overload, but both the table-name resolution and the query use
    ''' the supplied conn, ignoring the instance ConnectionString.
    ''' </summary>
    Public Function GetEntityObjects(Id As Integer, conn As String) As Entity.CLS_GruposNombresInfo
        Try
            Dim objBook As New CLS_MAESTRA With {.ConnectionString = conn}
            DictionaryTableName = objBook.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(DictionaryTableName) Then
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * FROM {0} WHERE IdGrupo = {1} ", DictionaryTableName, Id), conn)
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Return LoadEntityObject(dt.Rows(0))
                    End If
                End If
            End If
        Catch errorVariable As Exception
            Throw New Exception(errorVariable.Message)
        End Try
        Return Nothing
    End Function

    Public Function GetEntityObjects(MesGrupo As Integer, AnioGrupo As Integer) As List(Of Entity.CLS_GruposNombresInfo)
        Try
            Dim objBook As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            DictionaryTableName = objBook.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(DictionaryTableName) Then
                ' Column names come from FieldName and the values are Integers. For example,
                ' MesGrupo 3 and AnioGrupo 2024 produce "... WHERE <month column> = 3 AND <year
                ' column> = 2024 Order by IDGRUPO DESC".
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * FROM {0} WHERE {1} = {2} AND {3} = {4} Order by IDGRUPO DESC ", DictionaryTableName, FieldName.MesGrupo, MesGrupo, FieldName.AnioGrupo, AnioGrupo), Me.ConnectionString)
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Dim Collection As New List(Of Entity.CLS_GruposNombresInfo)

                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            For Each row As DataRow In dt.Rows
                                Collection.Add(LoadEntityObject(row))
                            Next
                            Return Collection
                        End If
                    End If
                End If
            End If
        Catch errorVariable As Exception
            Throw New Exception(errorVariable.Message)
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns True as soon as the statement has executed, whether or not any row matched IdGrupo.
    ''' When the table name is empty, control reaches End Function without a Return, so the Boolean
    ''' default False comes back.
    ''' </summary>
    Public Function GrabaMesAnioGrupo(IdGrupo As Integer, MesGrupo As Integer, AnioGrupo As Integer) As Boolean
        Try
            Dim objBook As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            DictionaryTableName = objBook.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(DictionaryTableName) Then
                ' The SET part is formatted first and the WHERE clause is appended by
                ' concatenation; IdGrupo 7 yields " WHERE  IdGrupo = 7", so only that row's month
                ' and year change.
                SqlHelper.ExecuteNonQuery(String.Format("Update {0} SET {1} = {2}, {3} = {4} ", DictionaryTableName, FieldName.MesGrupo, MesGrupo, FieldName.AnioGrupo, AnioGrupo) &
                                          " WHERE  IdGrupo = " & CStr(IdGrupo), Me.ConnectionString)
                Return True
            End If
        Catch errorVariable As Exception
            Throw New Exception(errorVariable.Message)
        End Try


    End Function


    ''' <summary>
    ''' The field list omits Id, leaving the key to the insert routine. The result is whatever
    ''' Functions.InsertinBook returns, or 0 when the entity is Nothing or the table name is blank.
    ''' </summary>
    Public Function Insert(GruposNombresInfo As Entity.CLS_GruposNombresInfo, conn As String) As Integer
        Try
            If GruposNombresInfo IsNot Nothing Then
                With GruposNombresInfo
                    Dim FieldsValues = New List(Of CLS_FieldValues)

                    ' NameOf turns each FieldNames member into its own name as text (for example
                    ' "AnioGrupo"). Integer values are passed as strings and tagged typeInteger so
                    ' the insert routine can treat them as numbers.
                    FieldsValues.Add(New CLS_FieldValues(NameOf(Entity.CLS_GruposNombresInfo.FieldNames.AnioGrupo), CStr(.AnioGrupo), ModEnums.FieldType.typeInteger))
                    FieldsValues.Add(New CLS_FieldValues(NameOf(Entity.CLS_GruposNombresInfo.FieldNames.Descripcion), .Descripcion, ModEnums.FieldType.typeString))
                    FieldsValues.Add(New CLS_FieldValues(NameOf(Entity.CLS_GruposNombresInfo.FieldNames.MesGrupo), CStr(.MesGrupo), ModEnums.FieldType.typeInteger))
                    FieldsValues.Add(New CLS_FieldValues(NameOf(Entity.CLS_GruposNombresInfo.FieldNames.Nombre), .Nombre, ModEnums.FieldType.typeString))


                    Dim objBook As New CLS_MAESTRA With {.ConnectionString = conn}
                    DictionaryTableName = objBook.GetHeaderTableName(m_BookName)

                    ' The resolved name serves only as a guard here, because InsertinBook receives
                    ' the book name rather than the table name. This check rejects whitespace-only
                    ' names, unlike the read methods, which test with IsNullOrEmpty.
                    If Not String.IsNullOrWhiteSpace(DictionaryTableName) Then
                        Return Functions.InsertinBook(m_BookName, FieldsValues, Nothing, conn)
                    End If

                End With
            End If
        Catch errorVariable As Exception
            Throw New Exception(errorVariable.Message)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Id appears both in the field list and, converted with CLng, as the record key argument to
    ''' UpdateinBook. The method returns 0 when the entity is Nothing or the table name is blank.
    ''' </summary>
    Public Function Update(GruposNombresInfo As Entity.CLS_GruposNombresInfo, conn As String) As Integer
        Try
            If GruposNombresInfo IsNot Nothing Then
                With GruposNombresInfo
                    Dim FieldsValues = New List(Of CLS_FieldValues)

                    FieldsValues.Add(New CLS_FieldValues(NameOf(Entity.CLS_GruposNombresInfo.FieldNames.Id), CStr(.Id), ModEnums.FieldType.typeInteger))
                    FieldsValues.Add(New CLS_FieldValues(NameOf(Entity.CLS_GruposNombresInfo.FieldNames.AnioGrupo), CStr(.AnioGrupo), ModEnums.FieldType.typeInteger))
                    FieldsValues.Add(New CLS_FieldValues(NameOf(Entity.CLS_GruposNombresInfo.FieldNames.Descripcion), .Descripcion, ModEnums.FieldType.typeString))
                    FieldsValues.Add(New CLS_FieldValues(NameOf(Entity.CLS_GruposNombresInfo.FieldNames.MesGrupo), CStr(.MesGrupo), ModEnums.FieldType.typeInteger))
                    FieldsValues.Add(New CLS_FieldValues(NameOf(Entity.CLS_GruposNombresInfo.FieldNames.Nombre), .Nombre, ModEnums.FieldType.typeString))
                    Dim objBook As New CLS_MAESTRA With {.ConnectionString = conn}
                    ' The guard resolves through the overridable BookName, while the write on the
                    ' following lines uses m_BookName.
                    DictionaryTableName = objBook.GetHeaderTableName(BookName)

                    If Not String.IsNullOrWhiteSpace(DictionaryTableName) Then
                        Return Functions.UpdateinBook(m_BookName, FieldsValues, Nothing, CLng(.Id), conn)
                    End If

                End With
            End If
        Catch errorVariable As Exception
            Throw New Exception(errorVariable.Message)
        End Try
        Return 0
    End Function


End Class

End Namespace
