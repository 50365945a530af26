' Reads, inserts, updates and deletes CLS_BitacoraInfo records kept in the table behind the book
' named by m_BookName. Every method first asks CLS_MAESTRA, using this instance's
' ConnectionString, for the header table of BookName and stores it in _TableName. When no table
' name comes back, the method does no work and returns Nothing. Reads run SQL text against that
' table through SqlHelper and map each DataRow to an entity with GetEntityObjects(row). Insert and
' Update pass a list of CLS_FieldValues to InsertinBook or UpdateinBook by book name. Overloads
' that take a FieldNames use the caller's column mapping instead of the instance's own.
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.SystemMapping
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Namespace Data
    Public Class CLS_BitacoraDAL
#Region " Metodos / Miembros / Funciones que debemos de cambiar DEBEN COINCIDIR EXACTAMENTE CON LA  DEL BUSINESS"
        ''' <summary>
        ''' Book key that CLS_MAESTRA resolves to a physical header table. It is a public constant,
        ''' so other code can read it without an instance. Some write overloads pass it directly
        ''' instead of going through BookName.
        ''' </summary>
        Public Const m_BookName As String = "gBitacora"
#End Region

#Region "Constructor por default"
        ''' <summary>
        ''' The global system connection string is copied only when it is not blank. Otherwise
        ''' ConnectionString stays Nothing, and the caller must set it before the first call,
        ''' because every method hands it to CLS_MAESTRA and SqlHelper.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End Sub
#End Region

        ''' <summary>
        ''' _TableName is shared state that every public method overwrites before use, so it only
        ''' reflects the most recent lookup. _FieldNames is created once per instance and supplies
        ''' the default column mapping returned by FieldName.
        ''' </summary>
        Dim _TableName As String = String.Empty, _FieldNames = New CLS_BitacoraInfo.FieldNames

        Public Property ConnectionString As String

#Region " Miembros que dependen de la base de datos y su estructura en una tabla "
        ''' <summary>
        ''' Overridable so that a subclass can point table lookups at another book. Every method
        ''' resolves its table from this value.
        ''' </summary>
        Public Overridable ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Default column mapping used by the overloads that take no FieldNames argument.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName As CLS_BitacoraInfo.FieldNames
            Get
                Return _FieldNames
            End Get
        End Property
#End Region

#Region " Metodos generales "

        ''' <summary>
        ''' Returns the rows whose FechaImportacion falls in the given calendar year. For example,
        ''' 2023 produces "where year(FechaImportacion)=2023". A missing table, a null result or
        ''' zero rows all return Nothing, never an empty list, so callers must test for Nothing
        ''' before iterating.
        ''' </summary>
        Public Function GetEntityObjectsByAño(ByVal año As Integer) As List(Of CLS_BitacoraInfo)
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not String.IsNullOrEmpty(_TableName) Then
                    ' The year is formatted straight into the SQL text. FechaImportacion is the
                    ' column name used here, whatever the FieldNames mapping says.
                    Dim tblData As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where year(FechaImportacion)={1}", _TableName, año), ConnectionString)
                    If tblData IsNot Nothing Then
                        If tblData.Rows.Count > 0 Then
                            Dim ListEntityObjects As New List(Of CLS_BitacoraInfo)
                            For Each rowData As DataRow In tblData.Rows
                                ' Each row goes through the single-row mapper, which repeats the
                                ' CLS_MAESTRA table lookup once per row. For example, 300 rows
                                ' cause 300 further lookups after the first one.
                                ListEntityObjects.Add(GetEntityObjects(rowData))
                            Next
                            Return ListEntityObjects
                        End If
                    End If
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same query as the overload above. The FieldName parameter hides the FieldName property
        ''' inside this method and is passed through to the row mapper, so the year filter still
        ''' uses the fixed FechaImportacion column.
        ''' </summary>
        Public Function GetEntityObjectsByAño(ByVal año As Integer, FieldName As CLS_BitacoraInfo.FieldNames) As List(Of CLS_BitacoraInfo)
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not String.IsNullOrEmpty(_TableName) Then
                    Dim tblData As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where year(FechaImportacion)={1}", _TableName, año), ConnectionString)
                    If tblData IsNot Nothing Then
                        If tblData.Rows.Count > 0 Then
                            Dim ListEntityObjects As New List(Of CLS_BitacoraInfo)
                            For Each rowData As DataRow In tblData.Rows
                                ListEntityObjects.Add(GetEntityObjects(rowData, FieldName))
                            Next
                            Return ListEntityObjects
                        End If
                    End If
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Builds one entity from a row by using the instance's own FieldName mapping. A column is
        ''' copied only when it is not DBNull; otherwise the property keeps whatever default a new
        ''' CLS_BitacoraInfo has. CType fails when a column holds an incompatible type, and a column
        ''' name missing from the row also fails; both surface through the Catch below.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_BitacoraInfo
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    ' The table name is resolved again even though the row already exists. This
                    ' check decides between returning an entity and returning Nothing.
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not String.IsNullOrEmpty(_TableName) Then
                    Dim BitacoraInfo As New CLS_BitacoraInfo
                    With BitacoraInfo
                        If Not IsDBNull(Row(FieldName.Id)) Then .Id = CType(Row(FieldName.Id), Integer)
                        If Not IsDBNull(Row(FieldName.FechaImportacion)) Then .FechaImportacion = CType(Row(FieldName.FechaImportacion), Date)
                        If Not IsDBNull(Row(FieldName.FileName)) Then .FileName = CType(Row(FieldName.FileName), String)
                        If Not IsDBNull(Row(FieldName.FullFileName)) Then .FullFileName = CType(Row(FieldName.FullFileName), String)
                        If Not IsDBNull(Row(FieldName.IdgMaestra)) Then .IdgMaestra = CType(Row(FieldName.IdgMaestra), Integer)
                        If Not IsDBNull(Row(FieldName.Message)) Then .Message = CType(Row(FieldName.Message), String)
                        If Not IsDBNull(Row(FieldName.XML)) Then .XML = CType(Row(FieldName.XML), String)
                        If Not IsDBNull(Row(FieldName.Origen)) Then .Origen = CType(Row(FieldName.Origen), String)
                        If Not IsDBNull(Row(FieldName.Usuario)) Then .Usuario = CType(Row(FieldName.Usuario), String)
                        If Not IsDBNull(Row(FieldName.Evento)) Then .Evento = CType(Row(FieldName.Evento), String)
                        If Not IsDBNull(Row(FieldName.FechaDeEvento)) Then .FechaDeEvento = CType(Row(FieldName.FechaDeEvento), Date)
                        If Not IsDBNull(Row(FieldName.SolicitudId)) Then .SolicitudId = CType(Row(FieldName.SolicitudId), Integer)
                    End With
                    Return BitacoraInfo
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same mapping as the overload above. Because Visual Basic ignores case, FIeldName here is
        ''' the parameter and hides the FieldName property, so every column lookup uses the caller's
        ''' mapping.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow, ByVal FIeldName As CLS_BitacoraInfo.FieldNames) As CLS_BitacoraInfo
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not String.IsNullOrEmpty(_TableName) Then
                    Dim BitacoraInfo As New CLS_BitacoraInfo
                    With BitacoraInfo
                        If Not IsDBNull(Row(FIeldName.Id)) Then .Id = CType(Row(FIeldName.Id), Integer)
                        If Not IsDBNull(Row(FIeldName.FechaImportacion)) Then .FechaImportacion = CType(Row(FIeldName.FechaImportacion), Date)
                        If Not IsDBNull(Row(FIeldName.FileName)) Then .FileName = CType(Row(FIeldName.FileName), String)
                        If Not IsDBNull(Row(FIeldName.FullFileName)) Then .FullFileName = CType(Row(FIeldName.FullFileName), String)
                        If Not IsDBNull(Row(FIeldName.IdgMaestra)) Then .IdgMaestra = CType(Row(FIeldName.IdgMaestra), Integer)
                        If Not IsDBNull(Row(FIeldName.Message)) Then .Message = CType(Row(FIeldName.Message), String)
                        If Not IsDBNull(Row(FIeldName.XML)) Then .XML = CType(Row(FIeldName.XML), String)
                        If Not IsDBNull(Row(FIeldName.Origen)) Then .Origen = CType(Row(FIeldName.Origen), String)
                        If Not IsDBNull(Row(FIeldName.Usuario)) Then .Usuario = CType(Row(FIeldName.Usuario), String)
                        If Not IsDBNull(Row(FIeldName.Evento)) Then .Evento = CType(Row(FIeldName.Evento), String)
                        If Not IsDBNull(Row(FIeldName.FechaDeEvento)) Then .FechaDeEvento = CType(Row(FIeldName.FechaDeEvento), Date)
                        If Not IsDBNull(Row(FIeldName.SolicitudId)) Then .SolicitudId = CType(Row(FIeldName.SolicitudId), Integer)
                    End With
                    Return BitacoraInfo
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Loads every row of the table with no filter. As in the by-year methods, an empty table
        ''' gives Nothing rather than an empty list.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of CLS_BitacoraInfo)
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not String.IsNullOrEmpty(_TableName) Then
                    Dim tblData As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0}", _TableName), ConnectionString)
                    If tblData IsNot Nothing Then
                        If tblData.Rows.Count > 0 Then
                            Dim ListEntityObjects As New List(Of CLS_BitacoraInfo)
                            For Each rowData As DataRow In tblData.Rows
                                ListEntityObjects.Add(GetEntityObjects(rowData))
                            Next
                            Return ListEntityObjects
                        End If
                    End If
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Looks a row up by its numeric id, which is formatted into the SQL. Only the first
        ''' returned row is mapped. If nothing matches, the result is Nothing.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_BitacoraInfo
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not String.IsNullOrEmpty(_TableName) Then
                    Dim tblData As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where id = {1}", _TableName, Id), ConnectionString)
                    If tblData IsNot Nothing Then
                        If tblData.Rows.Count > 0 Then
                            Return GetEntityObjects(tblData.Rows(0))
                        End If
                    End If
                End If

                Return Nothing
            Catch ex As Exception
                ' Unlike the other methods, this one rethrows the caught exception object itself
                ' instead of wrapping its message.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Writes a new record and returns whatever InsertinBook returns. Id is never sent.
        ''' FechaImportacion and FechaDeEvento both take the current time, so any dates set on the
        ''' entity are ignored. A Nothing entity or an unresolved table makes Return Nothing yield 0
        ''' for this Integer function.
        ''' </summary>
        Public Function Insert(ByVal BitacoraInfo As CLS_BitacoraInfo) As Integer
            Try
                ' The table lookup runs before the null check on the entity, so it happens even
                ' when there is nothing to insert.
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not BitacoraInfo Is Nothing Then
                    With BitacoraInfo
                        Dim f As New List(Of CLS_FieldValues)
                        f.Add(New CLS_FieldValues(FieldName.FechaImportacion, DateTime.Now, ModEnums.FieldType.Date))
                        f.Add(New CLS_FieldValues(FieldName.FileName, .FileName))
                        f.Add(New CLS_FieldValues(FieldName.FullFileName, .FullFileName))
                        ' IdgMaestra and SolicitudId are tagged as Long for the book layer. Text
                        ' columns rely on the two-argument constructor's default field type.
                        f.Add(New CLS_FieldValues(FieldName.IdgMaestra, .IdgMaestra, ModEnums.FieldType.Long))
                        f.Add(New CLS_FieldValues(FieldName.Message, .Message))
                        f.Add(New CLS_FieldValues(FieldName.XML, .XML))
                        f.Add(New CLS_FieldValues(FieldName.Origen, .Origen))
                        f.Add(New CLS_FieldValues(FieldName.Usuario, .Usuario))
                        f.Add(New CLS_FieldValues(FieldName.Evento, .Evento))
                        f.Add(New CLS_FieldValues(FieldName.FechaDeEvento, Now, ModEnums.FieldType.Date))
                        f.Add(New CLS_FieldValues(FieldName.SolicitudId, .SolicitudId, ModEnums.FieldType.Long))
                        ' The resolved table name only gates the call here; InsertinBook receives
                        ' the book name, not the table.
                        If Not String.IsNullOrWhiteSpace(_TableName) Then
                            Return InsertinBook(BookName, f, Nothing, ConnectionString)
                        End If
                    End With
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same field list as the overload above, but the keys come from the caller's FieldNames,
        ''' which hides the FieldName property within this method.
        ''' </summary>
        Public Function Insert(ByVal BitacoraInfo As CLS_BitacoraInfo, ByVal FieldName As CLS_BitacoraInfo.FieldNames) As Integer
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not BitacoraInfo Is Nothing Then
                    With BitacoraInfo
                        Dim f As New List(Of CLS_FieldValues)
                        f.Add(New CLS_FieldValues(FieldName.FechaImportacion, DateTime.Now, ModEnums.FieldType.Date))
                        f.Add(New CLS_FieldValues(FieldName.FileName, .FileName))
                        f.Add(New CLS_FieldValues(FieldName.FullFileName, .FullFileName))
                        f.Add(New CLS_FieldValues(FieldName.IdgMaestra, .IdgMaestra, ModEnums.FieldType.Long))
                        f.Add(New CLS_FieldValues(FieldName.Message, .Message))
                        f.Add(New CLS_FieldValues(FieldName.XML, .XML))
                        f.Add(New CLS_FieldValues(FieldName.Origen, .Origen))
                        f.Add(New CLS_FieldValues(FieldName.Usuario, .Usuario))
                        f.Add(New CLS_FieldValues(FieldName.Evento, .Evento))
                        f.Add(New CLS_FieldValues(FieldName.FechaDeEvento, Now, ModEnums.FieldType.Date))
                        f.Add(New CLS_FieldValues(FieldName.SolicitudId, .SolicitudId, ModEnums.FieldType.Long))
                        If Not String.IsNullOrWhiteSpace(_TableName) Then
                            ' This passes m_BookName rather than the overridable
                            ' BookName, so a subclass that overrides BookName still writes to this
                            ' book here. The table guard above does use BookName.
                            Return InsertinBook(m_BookName, f, Nothing, ConnectionString)
                        End If
                    End With
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Rewrites the record whose Id matches the entity and returns what UpdateinBook returns.
        ''' FechaImportacion and FechaDeEvento are left out of the list, so the stored dates keep
        ''' their values. A Nothing entity or an unresolved table returns 0.
        ''' </summary>
        Public Function Update(ByVal BitacoraInfo As CLS_BitacoraInfo) As Integer
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not BitacoraInfo Is Nothing Then
                    With BitacoraInfo
                        Dim f As New List(Of CLS_FieldValues)
                        f.Add(New CLS_FieldValues(FieldName.FileName, .FileName))
                        f.Add(New CLS_FieldValues(FieldName.FullFileName, .FullFileName))
                        f.Add(New CLS_FieldValues(FieldName.IdgMaestra, .IdgMaestra, ModEnums.FieldType.Long))
                        f.Add(New CLS_FieldValues(FieldName.Message, .Message))
                        f.Add(New CLS_FieldValues(FieldName.XML, .XML))
                        f.Add(New CLS_FieldValues(FieldName.Origen, .Origen))
                        f.Add(New CLS_FieldValues(FieldName.Usuario, .Usuario))
                        f.Add(New CLS_FieldValues(FieldName.Evento, .Evento))
                        f.Add(New CLS_FieldValues(FieldName.SolicitudId, .SolicitudId, ModEnums.FieldType.Long))
                        If Not String.IsNullOrWhiteSpace(_TableName) Then
                            ' The entity's Id selects the record. An Id that matches nothing still
                            ' reaches UpdateinBook unchanged.
                            Return UpdateinBook(BookName, f, Nothing, .Id, ConnectionString)
                        End If
                    End With
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Uses the caller's FieldNames for the column keys and sends the update to m_BookName
        ''' rather than the overridable BookName.
        ''' </summary>
        Public Function Update(ByVal BitacoraInfo As CLS_BitacoraInfo, ByVal FieldName As CLS_BitacoraInfo.FieldNames) As Integer
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not BitacoraInfo Is Nothing Then
                    With BitacoraInfo
                        Dim f As New List(Of CLS_FieldValues)
                        f.Add(New CLS_FieldValues(FieldName.FileName, .FileName))
                        f.Add(New CLS_FieldValues(FieldName.FullFileName, .FullFileName))
                        f.Add(New CLS_FieldValues(FieldName.IdgMaestra, .IdgMaestra, ModEnums.FieldType.Long))
                        f.Add(New CLS_FieldValues(FieldName.Message, .Message))
                        f.Add(New CLS_FieldValues(FieldName.XML, .XML))
                        f.Add(New CLS_FieldValues(FieldName.Origen, .Origen))
                        f.Add(New CLS_FieldValues(FieldName.Usuario, .Usuario))
                        f.Add(New CLS_FieldValues(FieldName.Evento, .Evento))
                        f.Add(New CLS_FieldValues(FieldName.SolicitudId, .SolicitudId, ModEnums.FieldType.Long))
                        If Not String.IsNullOrWhiteSpace(_TableName) Then
                            Return UpdateinBook(m_BookName, f, Nothing, .Id, ConnectionString)
                        End If
                    End With
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Deletes by numeric id and returns how many rows were removed.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                With New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    .ConnectionString = Me.ConnectionString
                    _TableName = .GetHeaderTableName(BookName)
                End With
                If Not String.IsNullOrEmpty(_TableName) Then
                    ' "select @@ROWCOUNT" in the same batch makes the scalar equal the delete's
                    ' affected-row count. For example, an existing Id gives 1 and an unknown Id
                    ' gives 0.
                    Return CInt(SqlHelper.ExecuteScalar(String.Format("delete from {0} where Id = {1}; select @@ROWCOUNT", _TableName, Id), ConnectionString, 0))
                End If

                ' An unresolved table also returns 0 here, so a 0 result cannot tell "no table"
                ' apart from "no such row".
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

#End Region

    End Class
End Namespace
