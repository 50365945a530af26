' Reads and writes entries of the "BitacoraInterfaseAlpha" book, a log with date, origin, event,
' description, user and message fields, as CLS_BitacoraInterfaseAlphaInfo entities. Every public
' method first asks CLS_MAESTRA for the book's header table name and stores it in the shared
' m_TableName field. It does any work only when that name is non-empty, and otherwise returns
' Nothing or 0. Loading by Id runs a formatted query and passes the first row to the DataRow
' overload, which maps it. Insert and Update build a list of CLS_FieldValues and pass it to
' Functions.InsertinBook or Functions.UpdateinBook.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace DataLayer.Interfaces
Public Class CLS_BitacoraInterfaseAlphaDAL
    ''' <summary>
    ''' BookName returns this same literal, and BookName is the value the methods pass to
    ''' CLS_MAESTRA and Functions, so overriding BookName changes which book is used while this
    ''' constant stays the same.
    ''' </summary>
    Public Const m_BookName As String = "BitacoraInterfaseAlpha"
    ''' <summary>
    ''' Every public method overwrites this before use, so it only holds the name from the latest
    ''' lookup. Its emptiness decides whether work proceeds, and it is formatted into the query in
    ''' GetEntityObjects(Id) and Delete.
    ''' </summary>
    Private m_TableName As String = String.Empty
    ''' <summary>
    ''' Typed as Object but returned by the strongly typed FieldName property, so that return
    ''' depends on VB's implicit conversion.
    ''' </summary>
    Private m_FieldNames As Object = New CLS_BitacoraInterfaseAlphaInfo.FieldNames
    Private m_ConnectionString As String

    ''' <summary>
    ''' The global system connection string is taken only when it is not blank. Otherwise
    ''' ConnectionString stays Nothing until a caller sets it, and it must be set before any other
    ''' call.
    ''' </summary>
    Sub New()
        If (Not String.IsNullOrWhiteSpace(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub
    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal value As String)
            m_ConnectionString = value
        End Set
    End Property

    Public Overridable ReadOnly Property BookName As String
        Get
            Return "BitacoraInterfaseAlpha"
        End Get
    End Property

    ''' <summary>
    ''' Supplies the column keys used to index the DataRow in GetEntityObjects.
    ''' </summary>
    Public Overridable ReadOnly Property FieldName As CLS_BitacoraInterfaseAlphaInfo.FieldNames
        Get
            Return m_FieldNames
        End Get
    End Property
    ''' <summary>
    ''' Gets Entity object from a Row of a Datatable
    ''' </summary>
    ''' <param name="Row">Row of a Datatable to read the information to Set in the EntityObject</param>
    ''' <returns>Filled Entity Object With information from a DataRow</returns>
    Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_BitacoraInterfaseAlphaInfo
        ' The table-name lookup still runs even though the row is already given; if the name is
        ' empty, the row is never read and Nothing is returned.
        Try
            Dim m_Maestra As CLS_MAESTRA = New CLS_MAESTRA
            m_Maestra.ConnectionString = m_ConnectionString
            m_TableName = m_Maestra.GetHeaderTableName(Me.BookName)
            Dim m_Data As CLS_BitacoraInterfaseAlphaInfo
            If (Not (String.IsNullOrEmpty(m_TableName))) Then
                m_Data = New CLS_BitacoraInterfaseAlphaInfo
                With m_Data
                    ' A column is copied only when it is not DBNull, so null columns leave the
                    ' entity's default values. A column missing from the row makes Row.Item throw,
                    ' and that error is rethrown as a new Exception with the same message.
                    If Not IsDBNull(Row.Item(Me.FieldName.Id)) Then
                        .Id = CInt(Row.Item(Me.FieldName.Id))
                    End If
                    If Not (IsDBNull(Row.Item(Me.FieldName.FechaDeEvento))) Then
                        .FechaDeEvento = CDate(Row.Item(Me.FieldName.FechaDeEvento))
                    End If
                    If Not (IsDBNull(Row.Item(Me.FieldName.Origen))) Then
                        .Origen = CStr(Row.Item(Me.FieldName.Origen))
                    End If
                    If Not (IsDBNull(Row.Item(Me.FieldName.Evento))) Then
                        .Evento = CStr(Row.Item(Me.FieldName.Evento))
                    End If
                    If Not (IsDBNull(Row.Item(Me.FieldName.Descripcion))) Then
                        .Descripcion = CStr(Row.Item(Me.FieldName.Descripcion))
                    End If
                    If Not (IsDBNull(Row.Item(Me.FieldName.UsuarioEvento))) Then
                        .UsuarioEvento = CStr(Row.Item(Me.FieldName.UsuarioEvento))
                    End If
                    ' The column key comes from FieldName.Messsage, while the value is stored in
                    ' the entity's Message property.
                    If Not (IsDBNull(Row.Item(Me.FieldName.Messsage))) Then
                        .Message = CStr(Row.Item(Me.FieldName.Messsage))
                    End If
                End With
                Return m_Data
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Gets Entity object from a Row ID of a Datatable
    ''' </summary>
    ''' <param name="Id">A Valid ID of the Book</param>
    ''' <returns>Filled Entity Object With information from a DataRow</returns>
    Public Function GetEntityObjects(ByVal Id As Integer) As CLS_BitacoraInterfaseAlphaInfo
        Try
            Dim m_Maestra As CLS_MAESTRA = New CLS_MAESTRA
            m_Maestra.ConnectionString = m_ConnectionString
            m_TableName = m_Maestra.GetHeaderTableName(Me.BookName)
            Dim m_Query As String
            Dim m_DataTable As DataTable
            If (Not (String.IsNullOrEmpty(m_TableName))) Then
                ' The table name and the Id are arguments 0 and 1 for the
                ' Strings.QueryGetTransaction format.
                m_Query = String.Format(Strings.QueryGetTransaction, m_TableName, Id)
                m_DataTable = SqlHelper.ExecuteDatatable(m_Query, Me.ConnectionString)
                If Not (m_DataTable Is Nothing) Then
                    If (m_DataTable.Rows.Count > 0) Then
                        ' Only the first row is mapped. A Nothing table or an empty result falls
                        ' through to Return Nothing.
                        Return GetEntityObjects(m_DataTable.Rows(0))
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

    Public Function Insert(ByVal BitacoraInfo As CLS_BitacoraInterfaseAlphaInfo) As Integer
        Try
            Dim m_Maestra As CLS_MAESTRA = New CLS_MAESTRA
            m_Maestra.ConnectionString = Me.ConnectionString
            m_TableName = m_Maestra.GetHeaderTableName(Me.BookName)
            If Not (BitacoraInfo Is Nothing) Then
                With BitacoraInfo
                    Dim m_Values As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)

                    ' CStr formats the date with the current culture, and a value at midnight
                    ' gives only the date part with no time. The field is tagged String, not a
                    ' date type. Id is not sent, so the book assigns it.
                    m_Values.Add(New CLS_FieldValues(Strings.FieldFechaEvento, CStr(.FechaDeEvento), ModEnums.FieldType.String))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldOrigen, .Origen, ModEnums.FieldType.CharacterOrText))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldEvento, .Evento, ModEnums.FieldType.CharacterOrText))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldDescripcion, .Descripcion, ModEnums.FieldType.CharacterOrText))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldUsuarioEvento, .UsuarioEvento, ModEnums.FieldType.CharacterOrText))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldMessage, .Message, ModEnums.FieldType.CharacterOrText))

                    ' The values are built before this check, so a blank table name still returns
                    ' 0 with nothing written.
                    If Not (String.IsNullOrWhiteSpace(m_TableName)) Then
                        Return Functions.InsertinBook(Me.BookName, m_Values, Nothing, Me.ConnectionString)
                    End If
                End With
            End If
            Return 0
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sends the same six fields as Insert, with the entity's Id widened to Long to pick the
    ''' record. It returns UpdateinBook's result, or 0 when the entity is Nothing or the table name
    ''' is blank.
    ''' </summary>
    Public Function Update(ByVal BitacoraInfo As CLS_BitacoraInterfaseAlphaInfo) As Integer
        Try
            Dim m_Maestra As CLS_MAESTRA = New CLS_MAESTRA
            m_Maestra.ConnectionString = Me.ConnectionString
            m_TableName = m_Maestra.GetHeaderTableName(Me.BookName)
            If Not (BitacoraInfo Is Nothing) Then
                With BitacoraInfo
                    Dim m_Values As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    m_Values.Add(New CLS_FieldValues(Strings.FieldFechaEvento, CStr(.FechaDeEvento), ModEnums.FieldType.String))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldOrigen, .Origen, ModEnums.FieldType.CharacterOrText))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldEvento, .Evento, ModEnums.FieldType.CharacterOrText))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldDescripcion, .Descripcion, ModEnums.FieldType.CharacterOrText))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldUsuarioEvento, .UsuarioEvento, ModEnums.FieldType.CharacterOrText))
                    m_Values.Add(New CLS_FieldValues(Strings.FieldMessage, .Message, ModEnums.FieldType.CharacterOrText))

                    If Not (String.IsNullOrWhiteSpace(m_TableName)) Then
                        Return Functions.UpdateinBook(Me.BookName, m_Values, Nothing, CType(.Id, Long), Me.ConnectionString)
                    End If
                End With
            End If
            Return 0
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Deletes by Id using the Strings.QueryDeleteTransaction format.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Try
            Dim m_Maestra As CLS_MAESTRA = New CLS_MAESTRA
            m_Maestra.ConnectionString = Me.ConnectionString
            m_TableName = m_Maestra.GetHeaderTableName(Me.BookName)
            Dim m_Query As String
            If Not (String.IsNullOrEmpty(m_TableName)) Then
                m_Query = String.Format(Strings.QueryDeleteTransaction, m_TableName, Id)
                ' CInt turns a Nothing scalar result into 0, so the caller gets 0 both when
                ' nothing comes back and when the table name is empty.
                Return CInt(SqlHelper.ExecuteScalar(m_Query, Me.ConnectionString, 0))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function


End Class
End Namespace
