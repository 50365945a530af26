' Maps rows of the clmprocnasa_opciones table, a tree of items linked through IDPARENT, to an
' object whose properties Insert and Update write out as literal SQL text. Shared getters read the
' children of a parent, one item by ID or by CODITEM, the parent of an item, or the whole table.
' Other shared getters read the clmprocnasa_tipo_archivo lookup table. All queries go through
' SqlHelper with CONFIG.CONN_STRING_SIST. Deleting walks the tree depth-first, so descendants and
' their file rows are removed before the item itself. Every database method catches its own
' exception and shows it in a MessageBox instead of rethrowing, so callers get Nothing or the
' type's default value.
Imports LORVAVEX.EVRERA.DataAccess
Imports [GLOBAL]
Namespace Classes

Public Class CLS_ITEMS

    ''' <summary>
    ''' Backing field for ID. Update and the parameterless Deleted use it to pick the row, so it
    ''' must hold an existing item's ID before either is called.
    ''' </summary>
    Protected m_ID As Integer
    Public Property ID As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property


    ''' <summary>
    ''' Exposes IDPADRE00, which Insert and Update write to the IDPARENT column.
    ''' </summary>
    Property Parent As Integer
        Get
            Return IDPADRE00
        End Get
        Set(ByVal value As Integer)
            IDPADRE00 = value
        End Set
    End Property
    ''' <summary>
    ''' Written to CODITEM. GetItemByClave_ looks items up by this value, and the child queries sort
    ''' by it.
    ''' </summary>
    Property Clave As String
    Property Opcion As String
        Get
            Return OPCITEM00
        End Get
        Set(ByVal value As String)
            OPCITEM00 = value
        End Set
    End Property
    Property Descripcion As String
        Get
            Return DESITEM00
        End Get
        Set(ByVal value As String)
            DESITEM00 = value
        End Set
    End Property
    ''' <summary>
    ''' Activo and Acceso are stored as 1 or 0 in ESTACTIVO and TIENEACCESO.
    ''' </summary>
    Property Activo As Boolean
    Property Acceso As Boolean
    Property Permiso As Integer
    Property Sistema As Integer

    ''' <summary>
    ''' Protected so that CLS_ITEMS_FILE can read the parent and the two texts directly when it
    ''' builds its own row.
    ''' </summary>
    Protected IDPADRE00 As Integer
    Protected OPCITEM00, DESITEM00 As String
    ''' <summary>
    ''' Sends one batch: the INSERT followed by SELECT SCOPE_IDENTITY(), so the scalar is the
    ''' identity generated by that insert. For example, 57 is returned when the new row gets ID 57.
    ''' The value is returned but not copied into m_ID.
    ''' </summary>
    Public Function Insert() As Integer

        Dim newId As Integer
        Try

            ' Each string value has its single quotes doubled, so a Clave of A'B is sent as
            ' 'A''B'. Booleans become 1 or 0, and integers are written unquoted.
            newId = SqlHelper.ExecuteScalar("set language english " & _
                                " insert into clmprocnasa_opciones (IDPARENT, CODITEM," & _
                                " OPCITEM, DESITEM, " & _
                                " ESTACTIVO, TIENEACCESO, NIVELPERMISO, SISTEMITEM" & _
                                ") values (" & _
                            IDPADRE00.ToString & "," & _
                            "'" & Replace(Clave, "'", "''") & "'," & _
                            "'" & Replace(OPCITEM00, "'", "''") & "'," & _
                            "'" & Replace(DESITEM00, "'", "''") & "'," & _
                            IIf(Activo, "1", "0") & "," & _
                            IIf(Acceso, "1", "0") & "," & _
                            Permiso.ToString & "," & _
                            Sistema.ToString & "); select SCOPE_IDENTITY()", CONFIG.CONN_STRING_SIST)
            Return newId
        Catch ex As Exception
            MessageBox.Show("Error al Insertar a la BD - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Overwrites every editable column of the row whose ID is m_ID, but only while its DELETEDITEM
    ''' is 0. The result is the affected-row count from ExecuteNonQuery, so 0 means no live row
    ''' matched.
    ''' </summary>
    Public Function Update() As Integer


        Dim ret As Integer
        Try
            ret = SqlHelper.ExecuteNonQuery("set language english " & _
                                "update clmprocnasa_opciones set " & _
                                "IDPARENT='" & IDPADRE00.ToString & "', " & _
                                "CODITEM='" & Replace(Clave, "'", "''") & "', " & _
                                "OPCITEM='" & Replace(OPCITEM00, "'", "''") & "', " & _
                                "DESITEM='" & Replace(DESITEM00, "'", "''") & "', " & _
                                "ESTACTIVO=" & IIf(Activo, "1", "0") & "," & _
                                "TIENEACCESO=" & IIf(Acceso, "1", "0") & "," & _
                                "NIVELPERMISO=" & Permiso.ToString & "," & _
                                "SISTEMITEM=" & Sistema.ToString & " where ID=" & _
                                m_ID & " and DELETEDITEM=0", CONFIG.CONN_STRING_SIST)
            Return ret
        Catch ex As Exception
            MessageBox.Show("Error al Actualizar a la BD - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the current item and its whole subtree, using m_ID.
    ''' </summary>
    Public Sub Deleted()
        Me.Deleted(m_ID)
    End Sub

    ''' <summary>
    ''' DeleteItem already shows its own errors, so this handler only sees failures that escape it.
    ''' </summary>
    Public Sub Deleted(ByVal Id As Integer)
        Try
            Me.DeleteItem(Id)
        Catch ex As Exception
            MessageBox.Show("Error al Insertar a la BD - " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Recursive depth-first delete. For item 5 with child 8, which itself has child 12, the calls
    ''' nest 5 → 8 → 12. Rows are removed in the order 12, 8, 5, each after its
    ''' clmprocnasa_opciones_file rows. Only rows with DELETEDITEM=0 are read or deleted.
    ''' </summary>
    Private Sub DeleteItem(ByVal itemId As Integer)
        Dim dt As DataTable, row As DataRow

        Try
            dt = SqlHelper.ExecuteDatatable("select * from clmprocnasa_opciones where IDPARENT=" & itemId.ToString & " and DELETEDITEM=0", CONFIG.CONN_STRING_SIST)

            ' The deletes run only when the child query returned a table; a Nothing result leaves
            ' this item in place.
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For Each row In dt.Rows
                        Me.DeleteItem(CType(row("ID"), Integer))
                    Next
                End If
                ' This item's file rows are removed before the item row itself.
                SqlHelper.ExecuteNonQuery("delete clmprocnasa_opciones_file where IDPARENT=" & itemId.ToString & " and DELETEDITEM=0", CONFIG.CONN_STRING_SIST)

                SqlHelper.ExecuteNonQuery("delete clmprocnasa_opciones where ID=" & itemId.ToString & " and DELETEDITEM=0", CONFIG.CONN_STRING_SIST)

            End If

        Catch ex As Exception
            ' Because each recursive level catches its own exception, a failure under one child
            ' does not stop its siblings or its ancestors from being deleted.
            MessageBox.Show("Error al Eliminar el Expediente - " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the live children of one parent in coditem order, or Nothing if the query threw.
    ''' </summary>
    Public Shared Function GetMenu_(Id As Integer) As DataTable

        Dim dt As DataTable

        dt = Nothing

        Try

            dt = SqlHelper.ExecuteDatatable("select * from clmprocnasa_opciones where IDPARENT=" & Id.ToString & " and DELETEDITEM=0 order by coditem", CONFIG.CONN_STRING_SIST)

        Catch ex As Exception
            MessageBox.Show("Error al obtener las Opciones de la BD - " & ex.Message)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Unlike the ID-based lookups, this also accepts rows whose DELETEDITEM is NULL. If several
    ''' rows share the key, only the first row returned is used.
    ''' </summary>
    Public Shared Function GetItemByClave_(cClave As String) As DataRow

        Dim dt As DataTable
        Dim row As DataRow

        row = Nothing

        Try

            dt = SqlHelper.ExecuteDatatable("select * from clmprocnasa_opciones where CODITEM='" & Replace(cClave.ToString, "'", "''") & "' and (DELETEDITEM=0 OR DELETEDITEM IS NULL)", CONFIG.CONN_STRING_SIST)

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    row = dt.Rows(0)
                Else
                    row = Nothing
                End If
            Else
                row = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("Error al obtener las Opciones por Clave - " & ex.Message)
        End Try

        Return row

    End Function


    ''' <summary>
    ''' Returns the whole type table with no DELETEDITEM filter, ordered by CODTIPO.
    ''' </summary>
    Public Shared Function GetTiposArchivo_() As DataTable

        Dim dt As DataTable

        dt = Nothing

        Try

            dt = SqlHelper.ExecuteDatatable("select * from clmprocnasa_tipo_archivo order by CODTIPO", CONFIG.CONN_STRING_SIST)

        Catch ex As Exception
            MessageBox.Show("Error al obtener los Tipos de Archivo - " & ex.Message)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Returns the trimmed CODTIPO of the live type with this ID, or String.Empty when no row
    ''' matches.
    ''' </summary>
    Public Shared Function GetTipoArchivobyId_(idTipo As Integer) As String

        Dim dt As DataTable

        dt = Nothing

        Try

            dt = SqlHelper.ExecuteDatatable("select * from clmprocnasa_tipo_archivo WHERE ID= " & idTipo & " and DELETEDITEM=0", CONFIG.CONN_STRING_SIST)


            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    Return dt.Rows(0)("CODTIPO").ToString.Trim
                End If
            End If


            Return String.Empty

        Catch ex As Exception
            MessageBox.Show("Error al obtener los Tipos de Archivo - " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Lists the children of Id whose DELETEDITEM is 0 or NULL, in CODITEM order, with a fixed
    ''' column set. When includeFile is true, one more column named FILE_ID is added to the select
    ''' list.
    ''' </summary>
    Public Shared Function GetItemOptions_(Id As Integer, includeFile As Boolean) As DataTable

        Dim dt As DataTable, cSql As String

        dt = Nothing

        Try

            cSql = "select a.ID, a.IDPARENT, a.CODITEM, a.OPCITEM, a.DESITEM, a.NIVELPERMISO "
            If includeFile Then
                cSql = cSql & ", with (1, '', a.ACTUALFILE, GETDATE()) FILE_ID "
            End If
            cSql = cSql & " from clmprocnasa_opciones a where " & _
                    " a.IDPARENT=" & Id.ToString & " and " & _
                    "    (a.DELETEDITEM=0 or a.DELETEDITEM IS NULL) order by a.CODITEM"

            dt = SqlHelper.ExecuteDatatable(cSql, CONFIG.CONN_STRING_SIST)

        Catch ex As Exception
            MessageBox.Show("Error al obtener los Tipos de Archivo - " & ex.Message)
        End Try

        Return dt

    End Function


    ''' <summary>
    ''' Reads IDPARENT of the item with this ID whatever its DELETEDITEM value, and returns 0 when
    ''' no row exists.
    ''' </summary>
    Public Shared Function GetPadre_(Id As Integer) As Integer

        Dim dt As DataTable

        Try

            dt = SqlHelper.ExecuteDatatable("select * from clmprocnasa_opciones where ID=" & Id.ToString, CONFIG.CONN_STRING_SIST)

            If dt.Rows.Count > 0 Then
                Return CType(dt.Rows(0)("IDPARENT"), Integer)
            End If

            Return 0

        Catch ex As Exception
            MessageBox.Show("Error al Obtener el Padre - " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns every row of the table, deleted ones included, ordered by coditem.
    ''' </summary>
    Public Shared Function GetMenu() As DataTable

        Dim dt As DataTable

        dt = Nothing

        Try

            dt = SqlHelper.ExecuteDatatable("select * from clmprocnasa_opciones order by coditem", CONFIG.CONN_STRING_SIST)

        Catch ex As Exception
            MessageBox.Show("Error al obtener las Opciones de la BD - " & ex.Message)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' id arrives as a string and is converted with CLng before going into the SQL. A non-numeric
    ''' value therefore raises an exception that is shown in the message box, and Nothing is
    ''' returned.
    ''' </summary>
    Public Shared Function GetItemById_(id As String) As DataRow

        Dim dt As DataTable, rowx As DataRow

        rowx = Nothing

        Try

            dt = SqlHelper.ExecuteDatatable("select * from clmprocnasa_opciones where ID=" & CLng(id).ToString & " and DELETEDITEM=0", CONFIG.CONN_STRING_SIST)

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    rowx = dt.Rows(0)
                Else
                    rowx = Nothing
                End If
            Else
                rowx = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("Error al obtener las Opciones por Id - " & ex.Message)
        End Try

        Return rowx


    End Function

End Class

End Namespace
