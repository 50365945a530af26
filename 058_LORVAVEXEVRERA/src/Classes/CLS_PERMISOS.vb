' Holds a set of numbered on/off rights for one subsystem and moves that set between memory and
' the permission tables kept for users, positions and groups. The writers delete the owner's rows
' for the subsystem in Sistema and then insert one row per flag that is on, so Sistema must hold
' an integer string before any save. The readers run a SELECT, start from all flags off and switch
' on the flag at each row's id_right. GetAllPerms_ feeds user, position and group rows into one
' shared instance, so the result is their union. Many failures are shown in a message box and
' reported as 0 or Nothing instead of being thrown.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports [GLOBAL]

Namespace Classes

<Serializable()> Public Class CLS_PERMISOS
    ''' <summary>
    ''' Declared with upper bound 100, so it holds 101 flags, indices 0 to 100; the save loops only
    ''' write 0 to 99, while Copy carries all 101. A new instance starts with every flag False.
    ''' </summary>
    Private _PERMIT(100) As Boolean

    ''' <summary>
    ''' Default property, so an instance can be indexed directly as perms(5) = True; an index below
    ''' 0 or above 100 throws IndexOutOfRangeException.
    ''' </summary>
    Default Public Property Permiso(ByVal Index As Integer) As Boolean
        Get
            Return _PERMIT(Index)
        End Get
        Set(ByVal Value As Boolean)
            _PERMIT(Index) = Value
        End Set
    End Property

    Private _SISTEMA As String
    Private _IDSIST As Integer
    ''' <summary>
    ''' Subsystem id kept as text: the readers assign an Integer into it by implicit conversion and
    ''' the writers read it back with Integer.Parse, so a Nothing or non-numeric value makes every
    ''' save fail.
    ''' </summary>
    Public Property Sistema() As String
        Get
            Return _SISTEMA
        End Get
        Set(ByVal Value As String)
            _SISTEMA = Value
        End Set
    End Property
    ''' <summary>
    ''' Overwrites this instance's Sistema before saving, so the new value stays on the object after
    ''' the call.
    ''' </summary>
    Public Function Save(ByVal UserID As Integer, ByVal cSistema As String) As Integer
        _SISTEMA = cSistema
        Return Save(UserID)
    End Function
    ''' <summary>
    ''' Replaces this user's rows for this subsystem: delete first, then one insert per flag that is
    ''' on. The delete and inserts run in one transaction, so a failure rolls them all back,
    ''' and 0 is returned.
    ''' </summary>
    Public Function Save(ByVal UserID As Integer) As Integer
        Try
            Return SavePermisos(UserID, CONFIG.CONN_STRING_PASS)
        Catch ex As Exception
            MessageBox.Show("ERROR al guardar permisos " & ex.Message)
            Return 0
        End Try
    End Function
    Public Function DeleteByUser(ByVal UserId As Integer) As Integer
        Try
            ' Unlike the save methods, this removes the user's rows for every subsystem, not just
            ' Sistema's, and it rethrows after the message so the caller sees the failure.
            Return SqlHelper.ExecuteNonQuery("DELETE tb_user_rights where " & _
                               " id_user = " & UserId.ToString & " ", CONFIG.CONN_STRING_PASS)
        Catch ex As Exception
            MessageBox.Show("ERROR al DeleteByUser " & ex.Message)
            Throw
        End Try
    End Function
    Public Function SetPermisosPuesto_(ByVal PuestoID As Integer) As Integer
        ' Each statement runs through its own connection-string call with no transaction, unlike
        ' SavePermisos, so an error part way leaves the rows already deleted or inserted in place.
        Try
            'Primero borramos todos los permisos que tenga el puesto para poder hacer el merge
            Dim ret As Integer = SqlHelper.ExecuteNonQuery("DELETE tb_position_rights where id_isit = " & Integer.Parse(Sistema).ToString & _
                               " and id_position = " & PuestoID.ToString & " ", CONFIG.CONN_STRING_PASS)

            For i As Integer = 0 To 99
                If Permiso(i) = True Then
                    ' Row values are position id, subsystem id, right index and a constant 1, in
                    ' the table's column order; with flags 3 and 7 on, this issues two inserts
                    ' carrying 3 and 7.
                    ret = SqlHelper.ExecuteNonQuery("INSERT INTO tb_Position_rights VALUES (" & PuestoID.ToString & "," & Integer.Parse(Sistema).ToString & "," & i.ToString & ", 1)", CONFIG.CONN_STRING_PASS)
                End If
            Next
            ' ret holds the result of the last statement run: the last insert's, or the delete's
            ' when no flag is on.
            Return ret
        Catch ex As Exception
            MessageBox.Show("ERROR al guardar permisos de puesto" & ex.Message)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Same delete-then-insert pattern as SetPermisosPuesto_, against the group table, whose
    ''' subsystem column is sistemaid.
    ''' </summary>
    Public Function SetPermGroup_(ByVal GroupID As Integer) As Integer
        Try
            'Primero borramos todos los permisos que tenga el grupo para poder hacer el merge
            Dim ret As Integer = SqlHelper.ExecuteNonQuery("DELETE tb_groupsRights where sistemaid = " & Integer.Parse(Sistema).ToString &
                               " and id_group = " & GroupID.ToString & " ", CONFIG.CONN_STRING_PASS)

            For i As Integer = 0 To 99
                If Permiso(i) = True Then
                    ret = SqlHelper.ExecuteNonQuery("INSERT INTO tb_groupsRights VALUES (" & GroupID.ToString & "," & Integer.Parse(Sistema).ToString & "," & i.ToString & ", 1)", CONFIG.CONN_STRING_PASS)
                End If
            Next
            Return ret
        Catch ex As Exception
            MessageBox.Show("ERROR al guardar permisos de grupo A" & ex.Message)
            Return 0
        End Try
    End Function
    Public Function Copy() As CLS_PERMISOS
        Dim mPermiso As CLS_PERMISOS = Nothing
        Try
            mPermiso = New CLS_PERMISOS
            mPermiso.Sistema = Sistema
            ' Builds a new flag array, so later changes to the copy's flags never alter this
            ' instance; the loop runs to 100 to cover every element.
            For i As Integer = 0 To 100
                mPermiso.Permiso(i) = Permiso(i)
            Next
            Return mPermiso
        Catch ex As Exception
            MessageBox.Show("ERROR al copiar permisos " & ex.Message)
        End Try
        ' Reached only when building the copy throws, after the message is shown.
        Return Nothing
    End Function

#Region "Metodos Estaticos"
    ''' <summary>
    ''' Save's work against the given connection string (Save passes the Pass database's), using
    ''' this instance's flags and Sistema.
    ''' </summary>
    Public Function SavePermisos(ByVal UserID As Integer, ByVal ConexionStringsP As String) As Integer
        Try
            Using cn As New SqlConnection(ConexionStringsP)
                cn.Open()
                ' The delete and every insert are given both cn and tr, which is what places them
                ' in the one transaction.
                Using tr As SqlTransaction = cn.BeginTransaction()
            'Primero borramos todos los permisos que tenga el usuario para poder hacer el merge
            Dim ret As Integer = SqlHelper.ExecuteNonQuery("DELETE tb_user_rights where id_isit = " & Integer.Parse(Me.Sistema).ToString & _
                                " and id_user = " & UserID.ToString & " ", cn, tr)

            For i As Integer = 0 To 99
                If Permiso(i) = True Then
                    ret = SqlHelper.ExecuteNonQuery("INSERT INTO tb_user_rights VALUES (" & UserID.ToString & "," & Integer.Parse(Sistema).ToString & "," & i.ToString & ", 1)", cn, tr)
                End If
            Next
            tr.Commit()
            ' Returned from inside both Using blocks; the transaction and connection are still
            ' disposed on the way out.
            Return ret
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show("ERROR al guardar permisos " & ex.Message)
            Return 0
        End Try
    End Function
    Public Shared Function GetPermitById_(ByVal PermitId As Integer, ByVal nIDSIST As Integer) As DataTable
        Try
            Return SqlHelper.ExecuteDatatable("SELECT * FROM tb_rights WHERE SISTEMAID =" & nIDSIST.ToString & " AND rightid= " & PermitId & " ", CONFIG.CONN_STRING_PASS)
        Catch ex As Exception
            ' After the message the function runs off its end and returns Nothing, so callers must
            ' check for it.
            MessageBox.Show("ERROR al retornar permiso " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' No Try here: query errors propagate to the caller, unlike GetPermitById_.
    ''' </summary>
    Public Shared Function GetAllPermisosBySystem_(ByVal nIDSIST As Integer) As DataTable
        Return SqlHelper.ExecuteDatatable("SELECT * FROM tb_rights WHERE SISTEMAID =" & nIDSIST.ToString & " ", CONFIG.CONN_STRING_PASS)
    End Function
    ''' <summary>
    ''' Filters by user only, so the table holds that user's rows for every subsystem.
    ''' </summary>
    Public Shared Function GetAllPermisosByUser_(ByVal nIDUSER As Integer) As DataTable
        Return SqlHelper.ExecuteDatatable("SELECT * FROM tb_user_rights WHERE id_USER =" & nIDUSER.ToString & " ", CONFIG.CONN_STRING_PASS)
    End Function
    ''' <summary>
    ''' The sources only ever set flags to True, so a right granted by the user, the position or any
    ''' of the user's groups ends up on; nothing here turns a flag off.
    ''' </summary>
    Public Shared Function GetAllPerms_(ByVal nIDSIST As Integer, ByVal nIDUSER As Integer, ByVal PositionId As Integer, ByVal GroupId As Integer) As CLS_PERMISOS
        Dim oPermisos As CLS_PERMISOS = New CLS_PERMISOS
        'Permisos propios del usuario
        GetPermisosTable("SELECT * FROM tb_user_rights WHERE SISTEMAID =" & nIDSIST.ToString & " AND id_user= " & nIDUSER.ToString & " ", nIDSIST, oPermisos)
        'Traer los permisos del puesto
        GetPermisosTable("SELECT * FROM tb_rightsId_position_rights WHERE SISTEMAID =" & nIDSIST.ToString & " AND id_position= " & PositionId & " ", nIDSIST, oPermisos)
        'Traer los permisos del grupo 
        Dim oGroups As List(Of Integer) = CLS_GROUP.GroupsIdsByUserId(nIDUSER)
        ' A Nothing group list just means no group rights are added.
        If oGroups IsNot Nothing Then
            For Each ngroupId As Integer In oGroups
                GetPermisosTable("SELECT * FROM tb_groupsrights WHERE SISTEMAID =" & nIDSIST.ToString & " AND id_group= " & ngroupId & " ", nIDSIST, oPermisos)
            Next
        End If
        ' Each source call catches its own errors, so a failing query only drops that source's
        ' flags while the object is still returned.
        Return oPermisos
    End Function
    Public Shared Function GetPermisosByUserAndSystem_(ByVal nIDSIST As Integer, ByVal nIDUSER As Integer) As CLS_PERMISOS
        Return GetPermisosTable("SELECT * FROM tb_user_rights WHERE SISTEMAID =" & nIDSIST.ToString & " AND id_user= " & nIDUSER.ToString & " ", nIDSIST)
    End Function
    Public Shared Function GetPermisosByPuestoAndSystem_(ByVal nIDSIST As Integer, ByVal nID_PUES As Integer) As CLS_PERMISOS
        Return GetPermisosTable("SELECT * FROM tb_rightsId_position_rights WHERE SISTEMAID =" & nIDSIST.ToString & " AND id_position= " & nID_PUES.ToString & " ", nIDSIST)
    End Function
    Public Shared Function GetPermByGroupAndSystem_(ByVal nIDSIST As Integer, ByVal GroupId As Integer) As CLS_PERMISOS
        Return GetPermisosTable("SELECT * FROM tb_groupsrights WHERE SISTEMAID =" & nIDSIST.ToString & " AND id_group= " & GroupId.ToString & " ", nIDSIST)
    End Function
    ''' <summary>
    ''' Fresh instance per query and no Try: database errors and id_right values outside 0 to 100
    ''' propagate to the caller. Example: rows with id_right 2 and 5 give an object with only flags
    ''' 2 and 5 on and Sistema set to the given id as text.
    ''' </summary>
    Private Shared Function GetPermisosTable(ByVal query As String, ByVal nSistema As Integer) As CLS_PERMISOS
        Dim mTabla As DataTable = SqlHelper.ExecuteDatatable(query, CONFIG.CONN_STRING_PASS)
        Dim mPermisos As CLS_PERMISOS = New CLS_PERMISOS
        mPermisos.Sistema = nSistema
        If mTabla IsNot Nothing Then
            For Each dr As DataRow In mTabla.Rows
                mPermisos.Permiso(dr("id_right")) = True
            Next
        End If
        Return mPermisos
    End Function
    ''' <summary>
    ''' Merging overload: sets flags on the passed instance without clearing those already on, and
    ''' overwrites its Sistema on each call. Errors are caught, so flags set from rows read before a
    ''' failure stay on.
    ''' </summary>
    Private Shared Sub GetPermisosTable(ByVal query As String, ByVal nSistema As Integer, ByRef oPermisos As CLS_PERMISOS)
        Try
            Dim mTabla As DataTable = SqlHelper.ExecuteDatatable(query, CONFIG.CONN_STRING_PASS)
            oPermisos.Sistema = nSistema
            If mTabla IsNot Nothing Then
                For Each dr As DataRow In mTabla.Rows
                    oPermisos.Permiso(dr("id_right")) = True
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("ERROR al obtener permisos " & ex.Message)
        End Try

    End Sub

#End Region

End Class
End Namespace
