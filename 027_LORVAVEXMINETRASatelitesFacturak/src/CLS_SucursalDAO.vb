' Reads and maintains branch (Sucursal) records kept in a book table whose name is resolved from
' the "eFact_Sucursales" prefix. GetSucursal and GetSucursales turn rows of that table into
' CLS_SurcursalInfo objects, and GetSucursalesTable supplies the raw rows for the list.
' CheckFields checks a fixed list of fifteen branch fields against the table schema and the
' template. It registers template fields and adds any missing columns in one ALTER TABLE. The help
' methods create lookup definitions over the same table, and the per-user variant builds its
' filter through GetFilterByUser. Every database call uses this object's ConnectionString, so it
' must be set before any method runs.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Public Class CLS_SucursalDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Every lookup below keys on this prefix: the header table name, the CONF_BLOQ row, the book
    ''' id and the help table name.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_Sucursales"
    ''' <summary>
    ''' Returns the same constant, so BookName and m_BookNamePrefix can be used in place of each
    ''' other in the calls below.
    ''' </summary>
    Shared ReadOnly Property BookName() As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property
#Region "Datos"


    ''' <summary>
    ''' Returns Nothing when no row matches. The integer is written as a quoted literal, so
    ''' SucursalId 7 produces WHERE ID='7'.
    ''' </summary>
    Public Function GetSucursal(ByVal SucursalId As Integer) As CLS_SurcursalInfo
        Dim _Dt As DataTable
        Dim _row As DataRow
        Dim _tableName As String
        Dim _err As Exception
        Dim _Sucursal As CLS_SurcursalInfo = Nothing
        Try

            ' The table name is resolved again on each call, through a new CLS_MAESTRA that shares
            ' this object's connection string.
            _tableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            _Dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID='{1}'", _tableName, SucursalId.ToString), ConnectionString)
            If Not _Dt Is Nothing Then
                If _Dt.Rows.Count > 0 Then
                    ' Only the first returned row is mapped; any further matching rows are
                    ' ignored.
                    _row = _Dt.Rows(0)
                    _Sucursal = New CLS_SurcursalInfo
                    With _Sucursal
                        ' ID is the one column read without a DBNull test, so every row must carry
                        ' an ID. Every other column falls back to String.Empty when it is DBNull.
                        .Id = _row("ID")
                        .Nombre = IIf(Not IsDBNull(_row("Nombre")), _row("Nombre"), String.Empty)
                        .Rfc = IIf(Not IsDBNull(_row("Rfc")), _row("Rfc"), String.Empty)
                        .Calle = IIf(Not IsDBNull(_row("Calle")), _row("Calle"), String.Empty)
                        .NoExterior = IIf(Not IsDBNull(_row("NoExterior")), _row("NoExterior"), String.Empty)
                        .NoInterior = IIf(Not IsDBNull(_row("NoInterior")), _row("NoInterior"), String.Empty)
                        .Colonia = IIf(Not IsDBNull(_row("Colonia")), _row("Colonia"), String.Empty)
                        .Referencia = IIf(Not IsDBNull(_row("Referencia")), _row("Referencia"), String.Empty)
                        .Localidad = IIf(Not IsDBNull(_row("Localidad")), _row("Localidad"), String.Empty)
                        .Municipio = IIf(Not IsDBNull(_row("Municipio")), _row("Municipio"), String.Empty)
                        .Estado = IIf(Not IsDBNull(_row("Estado")), _row("Estado"), String.Empty)
                        .Pais = IIf(Not IsDBNull(_row("Pais")), _row("Pais"), String.Empty)
                        .CodigoPostal = IIf(Not IsDBNull(_row("CodigoPostal")), _row("CodigoPostal"), String.Empty)
                        .Telefono = IIf(Not IsDBNull(_row("Telefono")), _row("Telefono"), String.Empty)
                        .LugarExpedicion = IIf(Not IsDBNull(_row("LugarExpedicion")), _row("LugarExpedicion"), String.Empty)
                        .ZonaHoraria = IIf(Not IsDBNull(_row("ZonaHoraria")), _row("ZonaHoraria"), String.Empty)


                    End With
                End If
            End If

            Return _Sucursal
        Catch ex As Exception
            _err = ex
            Throw (_err)
        End Try
    End Function
    ''' <summary>
    ''' Always returns a list when no exception occurs, and the list is empty when the table is null
    ''' or has no rows. The column mapping duplicates GetSucursal, so a column change must be made
    ''' in both places.
    ''' </summary>
    Public Function GetSucursales() As List(Of CLS_SurcursalInfo)
        Dim _row As DataRow
        Dim _Sucursal As CLS_SurcursalInfo
        Dim _Dt As DataTable
        Dim _Sucursales As List(Of CLS_SurcursalInfo)
        Dim _err As Exception
        Try
            _Sucursales = New List(Of CLS_SurcursalInfo)

            _Dt = GetSucursalesTable()
            If Not _Dt Is Nothing Then
                If _Dt.Rows.Count > 0 Then
                    For Each _row In _Dt.Rows
                        _Sucursal = New CLS_SurcursalInfo
                        With _Sucursal
                            .Id = _row("ID")
                            .Nombre = IIf(Not IsDBNull(_row("Nombre")), _row("Nombre"), String.Empty)
                            .Rfc = IIf(Not IsDBNull(_row("Rfc")), _row("Rfc"), String.Empty)
                            .Calle = IIf(Not IsDBNull(_row("Calle")), _row("Calle"), String.Empty)
                            .NoExterior = IIf(Not IsDBNull(_row("NoExterior")), _row("NoExterior"), String.Empty)
                            .NoInterior = IIf(Not IsDBNull(_row("NoInterior")), _row("NoInterior"), String.Empty)
                            .Colonia = IIf(Not IsDBNull(_row("Colonia")), _row("Colonia"), String.Empty)
                            .Referencia = IIf(Not IsDBNull(_row("Referencia")), _row("Referencia"), String.Empty)
                            .Localidad = IIf(Not IsDBNull(_row("Localidad")), _row("Localidad"), String.Empty)
                            .Municipio = IIf(Not IsDBNull(_row("Municipio")), _row("Municipio"), String.Empty)
                            .Estado = IIf(Not IsDBNull(_row("Estado")), _row("Estado"), String.Empty)
                            .Pais = IIf(Not IsDBNull(_row("Pais")), _row("Pais"), String.Empty)
                            .CodigoPostal = IIf(Not IsDBNull(_row("CodigoPostal")), _row("CodigoPostal"), String.Empty)
                            .Telefono = IIf(Not IsDBNull(_row("Telefono")), _row("Telefono"), String.Empty)
                            .LugarExpedicion = IIf(Not IsDBNull(_row("LugarExpedicion")), _row("LugarExpedicion"), String.Empty)
                            .ZonaHoraria = IIf(Not IsDBNull(_row("ZonaHoraria")), _row("ZonaHoraria"), String.Empty)

                        End With
                        _Sucursales.Add(_Sucursal)
                    Next
                End If
            End If
            Return _Sucursales
        Catch ex As Exception
            _err = ex
            Throw (_err)
        End Try
    End Function
    ''' <summary>
    ''' Returns every row of the header table, with no filter or ordering. GetSucursales builds its
    ''' list from this table.
    ''' </summary>
    Public Function GetSucursalesTable() As DataTable
        Dim _Dt As DataTable
        Dim _tableName As String

        Try
            _tableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            _Dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", _tableName), ConnectionString)
            Return _Dt
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The template id comes from CONF_BLOQ.Plantilla. Each field gets a position from _ColPos in a
    ''' fixed order: Nombre 0, RFC 1, Calle 2, NoExterior 3, NoInterior 4, Referencia 5, Colonia 6,
    ''' Localidad 7, Municipio 8, Estado 9, Pais 10, CodigoPostal 11, Telefono 12, LugarExpedicion
    ''' 13 and ZonaHoraria 14. Inserting a field in the middle shifts all later positions.
    ''' </summary>
    Public Function CheckFields() As Integer
        Dim _Const As Object = New CLS_BaseDataObject
        Dim _sql As String
        Dim _Columns As Integer
        Dim _Dt As DataTable
        Dim _FieldName, _FieldDescription As String
        Dim _ColPos As Integer
        Dim _strInsert As String
        Try
            _Const = New CLS_BaseDataObject
            _Dt = GetHeaderTableSchema(m_BookNamePrefix)
            _sql = String.Format("SELECT Plantilla FROM CONF_BLOQ WHERE Nombre = '{0}'", m_BookNamePrefix)
            ' _Const is typed Object, so this ExecuteScalar call is late-bound. Its result is
            ' converted to Integer and serves as both the template id and Cve_Doc.
            _Columns = _Const.ExecuteScalar(_sql, Nothing, Nothing)
            _strInsert = String.Empty
            ' In an Integer function, Return Nothing yields 0. The function also ends without an
            ' explicit return, so it returns 0 on every path that does not throw.
            If _Dt Is Nothing Then
                Return Nothing
            End If
            ' Nothing is registered and no column is added unless the table has columns and the
            ' template id is positive.
            If _Dt.Columns.Count > 0 AndAlso _Columns > 0 Then
                _ColPos = 0
                _FieldName = "Nombre"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                Dim _Help As String = "Nombre de la razon social/nombre de la sucursal a reportar en la factura"

                ' DataColumnCollection.Contains ignores case, so "RFC" below also matches a column
                ' named "Rfc". A missing column adds its description text to _strInsert, separated
                ' by commas.
                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                ' A template entry is searched for by name and template id, and a new one is
                ' inserted only when none is found. Rerunning the method therefore does not
                ' duplicate Nombre.
                Dim _Field As New CLS_DOC_GRL01 With {.Nombre = _FieldName}
                _Field.Cve_Doc = _Columns
                Dim _Aux() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(_Field)
                If _Aux Is Nothing OrElse _Aux.Length = 0 Then
                    ' Nombre is written inline, not through CheckFieldinTemplate. At position 0,
                    ' Coord_Y is 0*20 = 0 and Idx_Tab is 0*4 = 0.
                    With New CLS_DOC_GRL01
                        .CmpBase = "1"
                        .Coord_Y = _ColPos * 20
                        .Cve_Doc = _Columns
                        .Dato_Gen = _FieldName
                        .Documentacion = _Help
                        .Idx_Tab = _ColPos * 4
                        .Longitud = 40
                        .Nombre = _FieldName
                        .O_Dato = "1"
                        .Plantilla = _Columns
                        .Tipo_Sec = "E"
                        .Width = 112
                        .O_Dato = "1"
                        .C_Dato = 0
                        .Insert()
                    End With
                End If
                Dim DefaultCValue As Integer = 0
                _ColPos += 1
                _FieldName = "RFC"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = "Registro federal de contribuyentes de la sucursal"

                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                ' From here on, each field goes through CheckFieldinTemplate with its position,
                ' type, name, template id, help text, two sizes, a flag, a default value and a
                ' font.
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 20, 112, True, DefaultCValue, "Arial")

                _ColPos += 1
                _FieldName = "Calle"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)


                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                _Help = String.Empty
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 80, 400, True, 0, "Arial")

                _ColPos += 1
                _FieldName = "NoExterior"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty

                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                ' NoExterior passes fewer arguments than its neighbours, so a different
                ' CheckFieldinTemplate overload handles it.
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _Columns, _Help, 30)

                _ColPos += 1
                _FieldName = "NoInterior"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty

                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 30, 112, False, 0, "Arial")

                _ColPos += 1
                ' Referencia takes position 5, ahead of Colonia, although the read methods map
                ' Colonia first. Template order follows _ColPos, not the order of the DataRow
                ' reads.
                _FieldName = "Referencia"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty

                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 60, 400, False, 0, "Arial")

                _ColPos += 1
                _FieldName = "Colonia"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty

                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 80, 400, True, 0, "Arial")


                _ColPos += 1
                _FieldName = "Localidad"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty

                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 60, 200, False, 0, "Arial")

                _ColPos += 1
                _FieldName = "Municipio"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty

                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 60, 200, True, 0, "Arial")


                _ColPos += 1
                _FieldName = "Estado"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty
                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 60, 200, True, 0, "Arial")

                _ColPos += 1
                _FieldName = "Pais"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty
                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 60, 200, True, 0, "Arial")

                _ColPos += 1
                _FieldName = "CodigoPostal"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty
                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 10, 112, True, 0, "Arial")


                _ColPos += 1
                _FieldName = "Telefono"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty
                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 20, 112, False, 0, "Arial")


                _ColPos += 1
                _FieldName = "LugarExpedicion"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty
                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                ' LugarExpedicion passes 1000 as its first size, the largest value in the list.
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 1000, 350, False, 0, "Arial")

                _ColPos += 1
                _FieldName = "ZonaHoraria"
                _FieldDescription = String.Format("Campo de Sucursal {0}", _FieldName)
                _Help = String.Empty
                If Not _Dt.Columns.Contains(_FieldName) Then
                    _strInsert &= IIf(_strInsert.Trim = String.Empty, _FieldDescription, ", " & _FieldDescription)
                End If
                CheckFieldinTemplate(_ColPos, FieldType.Texto, _FieldName, _FieldName, _Columns, _Help, 300, 300, False, 0, "Arial")


                ' All missing columns go into a single ALTER TABLE. For example, if RFC and Calle
                ' are absent, the list inside add(...) is "Campo de Sucursal RFC, Campo de
                ' Sucursal Calle". The statement is skipped when every column exists.
                If _strInsert.Trim <> String.Empty Then
                    Dim _poco As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    _sql = String.Format("ALTER TABLE {0} add ({1})", _poco.GetHeaderTableName(m_BookNamePrefix), _strInsert)
                    _Const.ExecuteScalar(_sql, Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Looks up the help by the fixed description "Help de Sucursal" and returns the Id of the
    ''' first match without changing it. Only when none exists does it insert a new help. The result
    ''' is 0 when the book id is not positive.
    ''' </summary>
    Public Function GetSucursalHelp() As Integer
        Dim _ids As Integer
        Try
            ' The book id comes from CLS_Conf_Bloq, and it is also embedded in the help code.
            Dim _book As Integer = New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}.GetBookId(m_BookNamePrefix)
            If _book > 0 Then
                Dim _hlp As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_HELP
                Dim _help As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_TabEstInfo
                With _help
                    .Description = "Help de Sucursal"
                    ' The description set on _help serves as the search criterion. The same object
                    ' is then filled in and inserted when the search finds nothing.
                    Dim _table As List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_TabEstInfo) = _hlp.FindBy(_help)
                    If Not _table Is Nothing AndAlso _table.Count > 0 Then
                        Return _table(0).Id
                    Else

                        Dim _hdrtbname As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        .Field1 = "ID"
                        .Field2 = "Nombre"
                        .Field3 = "Rfc"
                        ' With a book id of 12, the code becomes "LkupSuc12".
                        .Code = "LkupSuc" & _book
                        .Header1 = "Sucursal"
                        .Header2 = "Municipio"
                        .Header3 = "Estado"
                        .TableName = _hdrtbname.GetHeaderTableName(BookName)
                        _ids = _hlp.Insert(_help)

                    End If
                End With
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return _ids
    End Function
    ''' <summary>
    ''' Passes BookName together with the caller's field name and description to
    ''' CLS_TAB_EST.GetBindingId, and returns the id unchanged.
    ''' </summary>
    Public Function GetBindingSucursal(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
        Dim _bnd As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_TAB_EST
        Return _bnd.GetBindingId(BookName, FieldName, FieldDescription)
    End Function
    ''' <summary>
    ''' Unlike GetSucursalHelp, this method never reuses an existing help. Every help with the
    ''' user's description is logically deleted, and a new one is inserted on each call, so repeated
    ''' calls return a fresh Id.
    ''' </summary>
    Public Function GetSucursalByUserHelp(ByVal User As String, ByVal SucursalesList As List(Of String)) As Integer
        Dim _ids As Integer
        Try
            Dim _book As Integer = New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}.GetBookId(m_BookNamePrefix)
            If _book > 0 Then
                Dim _hlp As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_HELP
                Dim _help As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_TabEstInfo
                With _help
                    .Description = "Help de Sucursal for User " & User
                    Dim _table As List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_TabEstInfo) = _hlp.FindBy(_help)
                    If Not _table Is Nothing Then
                        If _table.Count > 0 Then
                            For Each _td As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_TabEstInfo In _table
                                ' Deleting before inserting leaves only the newly inserted help as
                                ' the live entry for this user.
                                _hlp.DeleteLogic(_td.Id)
                            Next
                        End If
                    End If
                    Dim _hdrtbname As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    .Field1 = "ID"
                    .Field2 = "Nombre"
                    .Field3 = "Rfc"
                    ' For book 12 and user "u1", the code is "LkupSuc12 USER u1".
                    .Code = "LkupSuc" & _book & " USER " & User
                    .Header1 = "Sucursal"
                    .Header2 = "Municipio"
                    .Header3 = "Estado"
                    .TableName = _hdrtbname.GetHeaderTableName(m_BookNamePrefix)
                    ' GetFilterByUser saves the filter first, so its id exists before the help
                    ' that refers to it is inserted.
                    .FilterId = GetFilterByUser(User, SucursalesList)
                    _ids = _hlp.Insert(_help)
                End With
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return _ids
    End Function
    ''' <summary>
    ''' Builds a saved template filter that limits the branch book to the given list. Existing
    ''' filters with the same description are emptied and saved first. The method returns whatever
    ''' Save returns, which GetSucursalByUserHelp stores as FilterId.
    ''' </summary>
    Function GetFilterByUser(ByVal User As String, ByVal SucursalesList As List(Of String)) As Integer
        Dim _bookId As Integer
        Dim _itm As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail
        Dim _i As Integer
        Dim _sql As String
        Dim _Filtros As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters)
        Try
            ' _bookId holds the TemplateId of the book, not the id used by the help methods.
            _bookId = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(m_BookNamePrefix).TemplateId
            Dim _filterObj As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            With _filterObj
                .FilterDescription = "Filtro de Sucursal para usuario " & User & " Template : " & _bookId.ToString
                ' The search uses the description on _filterObj, which includes both the user and
                ' the template id.
                _Filtros = _filterObj.FindBy(_filterObj)

                If Not _Filtros Is Nothing AndAlso _Filtros.Count > 0 Then
                    Dim _iFil As Integer = _Filtros.Count - 1
                    For _c = 0 To _iFil
                        ' Each earlier filter with this description has its detail list cleared
                        ' and is saved again, so it no longer restricts anything.
                        If Not _Filtros(_c).FilterCollection Is Nothing Then _Filtros(_c).FilterCollection.Clear()
                        _Filtros(_c).Save()
                    Next
                End If

                _sql = String.Empty

                ' For the list {"3","5"}, the selection becomes "ID= '3' OR ID= '5'". Single
                ' quotes inside an entry are doubled, and an empty list yields an empty selection.
                For _i = 0 To SucursalesList.Count - 1
                    _sql &= "ID= '" & SucursalesList(_i).ToString.Replace("'", "''") & "'"
                    If _i < SucursalesList.Count - 1 Then _sql &= " OR "
                Next
                If Not _Filtros Is Nothing AndAlso _Filtros.Count > 0 Then
                    For _i = 0 To _Filtros.Count - 1
                        If Not .FilterCollection Is Nothing Then .FilterCollection.Clear()
                    Next
                End If
                .FilterCollection = New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                ' One detail is added per list entry, named SUC1, SUC2 and so on. Each detail
                ' compares Nombre with "=" against that entry, and the details are joined with Or.
                For _i = 0 To SucursalesList.Count - 1
                    _itm = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail
                    _itm.VariableName = "SUC" & (_i + 1).ToString
                    _itm.Concatena = "Or"
                    _itm.FieldName = "Nombre"
                    _itm.FieldDescription = "Nombre"
                    _itm.FieldBookType = "VARCHAR"
                    _itm.SectionType = "H"
                    _itm.Operator = "="
                    _itm.DefValue = SucursalesList(_i)
                    .FilterCollection.Add(_itm)
                Next
                .TemplateId = _bookId
                .FilterSelection = _sql
                Return .Save()

            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the highest ID in the table, or 0 when the table is empty, the value is not numeric
    ''' or the value is not positive.
    ''' </summary>
    Public Function GetDocumentNumber() As Integer
        Dim _hdr As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim _table As String = _hdr.GetHeaderTableName(m_BookNamePrefix)
        ' The query takes the highest ID in the table. An empty table yields a null value.
        Dim _sql As String = String.Format("SELECT MAX(ID) FROM {0}", _table)
        Dim _val As Object = SqlHelper.ExecuteScalar(_sql, ConnectionString)
        Dim _max As Integer
        ' _max starts at 0, so a null, non-numeric or non-positive maximum leaves it at 0. For
        ' example, a maximum ID of 42 returns 42.
        If Not _val Is Nothing AndAlso IsNumeric(_val) AndAlso CInt(_val) > 0 Then
            _max = _val
        End If
        Return _max
    End Function
#End Region
End Class
