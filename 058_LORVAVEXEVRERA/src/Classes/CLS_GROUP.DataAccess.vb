' Reads and writes group records in the Group_ table of two databases, one reached through
' CONFIG.CONN_STRING_PASS and one through CONFIG_CORP.DbConsoftConnectionString, and can also copy
' a group onto a caller-supplied object sent to a web service. GetAllGroups_, GetGroupById_ and
' GetGroupByCode_ use the second database whenever DbConsoftServer is non-blank and the first
' otherwise. Single-group lookups go through GetGroupDbPass or GetGroupDbConsoft, which, like
' GetEntityObject, map the first row with the same null defaults and split the AllowedDays string
' into seven per-position flags. Insert and Update then hand the group's id to the permissions
' object built in the constructor.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Library

Namespace Classes
Partial Public Class CLS_GROUP
    Inherits CLS_ELEMENTO


    ''' <summary>
    ''' The permissions object must exist before Insert or Update run, since both call SetPermGroup_
    ''' on it right after writing the group row.
    ''' </summary>
    Public Sub New()
        m_PERMISOS = New CLS_PERMISOS
    End Sub

    ''' <summary>
    ''' Returns the new IdGroup, or 0 on any error after showing a message box, so callers can treat
    ''' 0 as failure.
    ''' </summary>
    Public Overridable Function Insert() As Integer
        Try
            ' Single quotes in the text fields are doubled so each value stays inside its SQL
            ' string literal. The trailing SCOPE_IDENTITY select in the same batch yields the
            ' identity generated by this insert, which is converted to Integer.
            Dim Answer As Integer = SqlHelper.ExecuteScalar("insert Group_(Code,Description,Lvl,DayIni,DayFin,AllowedDays,InitTime,FinalTime" & _
            ") Values('" & Replace(Clave, "'", "''") & "','" & Replace(Descripcion, "'", "''") & "'," & m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & Replace(m_DIAS, "'", "''") & "','" & Format(m_HORAINI, [GLOBAL].FORMATO_TIME) & "','" & _
            Format(m_HORAFIN, [GLOBAL].FORMATO_TIME) & "'); select SCOPE_IDENTITY()", [GLOBAL].CONFIG.CONN_STRING_PASS)  'RETORNA EL CAMPO INSERTADO "ID"
            ' This call is inside the same Try, so an error here also makes the method return 0
            ' even though the row has already been inserted.
            m_PERMISOS.SetPermGroup_(Answer)
            Return Answer
        Catch ex As Exception
            MessageBox.Show("INSERT GROUP " & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Unlike Insert, errors are not shown to the user but rethrown with a prefixed message, and
    ''' IdGroup is written as null while the creation date goes in as a yyyyMMdd string, for example
    ''' 20240105.
    ''' </summary>
    Public Overridable Function SaveInDbConsoft(ByVal ProjectId As Integer, ByVal License As String) As Integer
        Try
            'GUARDA EN BASE DE DATOS DE CONSOFT
            Return SqlHelper.ExecuteScalar("insert Group_(IdGroup, Code,Description,Lvl,DayIni,DayFin,AllowedDays,InitTime,FinalTime,FechaCreacion" & _
                ",IdProyecto, License) Values(null,'" & Replace(Clave, "'", "''") & "','" & Replace(Descripcion, "'", "''") & "'," & m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & Replace(m_DIAS, "'", "''") & "','" & _
                Format(m_HORAINI, [GLOBAL].FORMATO_TIME) & "','" & Format(m_HORAFIN, [GLOBAL].FORMATO_TIME) & "','" & CreateDate.ToString("yyyyMMdd") & "'," & ProjectId & ",'" & Replace(License, "'", "''") & "')", [GLOBAL].CONFIG_CORP.DbConsoftConnectionString)  'RETORNA EL CAMPO INSERTADO "Id"
        Catch ex As Exception
            Throw New Exception(String.Format("Grabar Grupo en Db Consoft: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Group and ConsoftWS are typed Object, so every property and the InsertGroup call are
    ''' resolved at run time and fail only when the method runs if a member is missing.
    ''' </summary>
    Public Overridable Function SaveInDbConsoftWS(ByVal Group As Object, ConsoftWS As Object, ByVal License As String) As Integer
        Try
            'GUARDA EN BASE DE DATOS DE CONSOFT
            If Group IsNot Nothing Then
                With Group
                    .Clave = Me.Clave
                    .Descripcion = Me.Descripcion
                    .Lvl = Me.m_NIVEL
                    .m_DIAINI = Me.m_DIAINI
                    .DayFin = Me.m_DIAFIN
                    .HoraInicial = Me.HoraInicial
                    .HoraFinal = Me.HoraFinal
                    .AllowedDays = Me.m_DIAS
                    ' Each of .a to .g takes one character of m_DIAS by position 1 to 7: a blank
                    ' or missing character gives False and anything else True, so "1 1 1 1" gives
                    ' True, False, True, False, True, False, True.
                    .a = IIf(Trim(Mid(Me.m_DIAS, 1, 1)) = String.Empty, False, True)
                    .b = IIf(Trim(Mid(Me.m_DIAS, 2, 1)) = String.Empty, False, True)
                    .c = IIf(Trim(Mid(Me.m_DIAS, 3, 1)) = String.Empty, False, True)
                    .d = IIf(Trim(Mid(Me.m_DIAS, 4, 1)) = String.Empty, False, True)
                    .e = IIf(Trim(Mid(Me.m_DIAS, 5, 1)) = String.Empty, False, True)
                    .f = IIf(Trim(Mid(Me.m_DIAS, 6, 1)) = String.Empty, False, True)
                    .g = IIf(Trim(Mid(Me.m_DIAS, 7, 1)) = String.Empty, False, True)
                    .m_CreateDate = Me.m_CreateDate
                    ' The web service's result becomes this method's result; when Group is Nothing
                    ' the method returns Nothing, which an Integer result turns into 0.
                    Return ConsoftWS.InsertGroup(Group, License)
                End With

            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' After the message box the method falls out of the Try with no Return, so the caller
            ' gets the default Integer result.
            MessageBox.Show("GET GROUP: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' The row is found by Code, so Code itself is never changed here, and the result is the
    ''' affected-row count from ExecuteNonQuery, 0 when no group has that Code.
    ''' </summary>
    Public Overridable Function Update() As Integer
        Try
            Dim Answer As Integer = SqlHelper.ExecuteNonQuery("Update Group_ set Description='" & Replace(Descripcion, "'", "''") & "',Lvl=" & m_NIVEL.ToString & ",DayIni=" & m_DIAINI.ToString & _
                ",DayFin=" & m_DIAFIN.ToString & ",AllowedDays='" & Replace(m_DIAS, "'", "''") & "',InitTime='" & Format(m_HORAINI, [GLOBAL].FORMATO_TIME) & "',FinalTime='" & _
                                                        Format(m_HORAFIN, [GLOBAL].FORMATO_TIME) & "' where Code='" & Replace(Clave, "'", "''") & "'", [GLOBAL].CONFIG.CONN_STRING_PASS)
            ' The id is read back by Code because this method does not use the ID property, and
            ' the permissions update runs only after the row update has succeeded.
            m_PERMISOS.SetPermGroup_(Me.GetGroupId_(Clave))
            Return Answer
        Catch ex As Exception
            MessageBox.Show("UPDATE GROUP_ " & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The id must be read before the Group_ row is deleted, since the later RelGroupProyect delete
    ''' needs it and the lookup would find nothing afterwards.
    ''' </summary>
    Public Overridable Function Delete(ByVal Code As String) As Integer
        Dim IdGroup As Integer = Me.GetGroupId_(Code)
        SqlHelper.ExecuteScalar(String.Format("delete from Group_ where Code = '{0}'", Replace(Code, "'", "''")), [GLOBAL].CONFIG.CONN_STRING_PASS)
        SqlHelper.ExecuteScalar(String.Format("delete from RelGroupProyect where IdGroup = {0}", IdGroup), [GLOBAL].CONFIG.CONN_STRING_PASS)
    End Function

    ''' <summary>
    ''' Deletes only the rows of RelWebUsersGroup and RelGroupProyect that point at the id; the
    ''' Group_ row itself is left in place.
    ''' </summary>
    Public Function Delete(ByVal IdGroup As Integer) As Integer
        SqlHelper.ExecuteScalar(String.Format("delete RelWebUsersGroup where IdGrupo = {0}", IdGroup), [GLOBAL].CONFIG.CONN_STRING_PASS)
        SqlHelper.ExecuteScalar(String.Format("delete from RelGroupProyect where IdGroup = {0}", IdGroup), [GLOBAL].CONFIG.CONN_STRING_PASS)
    End Function

    ''' <summary>
    ''' Used by Update and by Delete(Code) to turn a Code into its IdGroup; the single quotes are
    ''' doubled as in the other queries.
    ''' </summary>
    Private Function GetGroupId_(ByVal Code As String) As Integer
        Return SqlHelper.ExecuteScalar(String.Format("select IdGroup from Group_ where Code = '{0}'", Replace(Code, "'", "''")), [GLOBAL].CONFIG.CONN_STRING_PASS)
    End Function

    ''' <summary>
    ''' Shows a message and returns Nothing if either query throws, so callers must check for
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetAllGroups_() As DataTable
        Try
            If String.IsNullOrWhiteSpace([GLOBAL].CONFIG_CORP.DbConsoftServer) Then
                Return GetAllGroupsDbPass()
            Else
                Return GetAllGroupsDbConsoft()
            End If
        Catch ex As Exception
            MessageBox.Show("Get All Groups " & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every column of Group_ from the CONN_STRING_PASS database.
    ''' </summary>
    Public Shared Function GetAllGroupsDbPass() As DataTable
        Dim Resp As DataTable = SqlHelper.ExecuteDatatable("select * from Group_ ", [GLOBAL].CONFIG.CONN_STRING_PASS)
        If Resp IsNot Nothing Then
            Return Resp
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the GetAllGroups stored procedure on the Consoft database, so the columns returned
    ''' depend on that procedure rather than on a query written here.
    ''' </summary>
    Public Shared Function GetAllGroupsDbConsoft() As DataTable
        Dim Resp As DataTable = SqlHelper.ExecuteDatatable("exec GetAllGroups", [GLOBAL].CONFIG_CORP.DbConsoftConnectionString)
        If Resp Is Nothing Then
            Resp = Nothing
        End If
        Return Resp
    End Function

    ''' <summary>
    ''' Returns an empty list for a UserId of 0 or less without querying.
    ''' </summary>
    Public Shared Function GroupsIdsByUserId(ByVal UserId As Integer) As List(Of Integer)
        Dim Answer As List(Of Integer) = Nothing
        Try
            Answer = New List(Of Integer)
            If UserId > 0 Then
                ' Matches the user against the Id column of RelWebUsersGroup and collects the
                ' IdGrupo value of each row.
                Dim Groups As DataTable = SqlHelper.ExecuteDatatable(String.Format("select IdGrupo from RelWebUsersGroup where Id = {0}", UserId), [GLOBAL].CONFIG.CONN_STRING_PASS)
                If Groups IsNot Nothing Then
                    For Each Group As DataRow In Groups.Rows
                        Answer.Add(Group("IdGrupo"))
                    Next
                End If
            End If
            Return Answer
        Catch ex As Exception
            ' The list is created before the query, so after an error the caller gets the ids
            ' added so far rather than Nothing.
            MessageBox.Show("GroupsIdsByUserId " & ex.Message)
        End Try
        Return Answer
    End Function

    ''' <summary>
    ''' Reads only Code and Description, from whatever connection string the caller passes, and
    ''' rethrows errors with a "GET GROUP" prefix instead of showing them.
    ''' </summary>
    Public Shared Function GetAllGroups(ByVal ConnectionString As String) As DataTable
        Dim DT As DataTable = Nothing
        Try
            Dim DTG As DataTable = SqlHelper.ExecuteDatatable("select Code,Description from Group_", ConnectionString)
            If DTG IsNot Nothing Then
                Return DTG
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GET GROUP: {0}", ex.Message))
        End Try
        Return DT
    End Function

    ''' <summary>
    ''' Same as GetAllGroups but returns every column of Group_ from the given connection.
    ''' </summary>
    Public Shared Function GetAllRelations(ByVal ConnectionString As String) As DataTable
        Dim DT As DataTable = Nothing
        Try
            Dim Answer As DataTable = SqlHelper.ExecuteDatatable("select * from Group_", ConnectionString)
            If Answer IsNot Nothing Then
                Return Answer
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GET GROUP: {0}", ex.Message))
        End Try
        Return DT
    End Function


    ''' <summary>
    ''' Chooses the database the same way GetAllGroups_ does, by whether DbConsoftServer is blank.
    ''' </summary>
    Public Shared Function GetGroupById_(ByVal nID As Integer) As CLS_GROUP
        If String.IsNullOrWhiteSpace([GLOBAL].CONFIG_CORP.DbConsoftServer) Then
            Return GetGroupByIdDbPass(nID)
        Else
            Return GetGroupByIdDbConsoft(nID)
        End If
    End Function

    Public Shared Function GetGroupByIdDbPass(ByVal Id As Integer) As CLS_GROUP
        Return GetGroupDbPass(String.Format("select * from Group_ where IdGroup={0}", Id))
    End Function

    ''' <summary>
    ''' Filters on a column named Id rather than IdGroup and keeps only the first row, while the
    ''' mapper still reads IdGroup from that row.
    ''' </summary>
    Public Shared Function GetGroupByIdDbConsoft(ByVal Id As Integer) As CLS_GROUP
        Return GetGroupDbConsoft(String.Format("select top 1 * from Group_ where Id = {0}", Id))
    End Function

    ''' <summary>
    ''' Chooses the database by whether DbConsoftServer is blank; both branches look the group up by
    ''' Code.
    ''' </summary>
    Public Shared Function GetGroupByCode_(ByVal cCLAVE As String) As CLS_GROUP
        If String.IsNullOrWhiteSpace([GLOBAL].CONFIG_CORP.DbConsoftServer) Then
            Return GetGroupByCodeDbPass(cCLAVE)
        Else
            Return GetGroupByCodeDbConsoft(cCLAVE)
        End If
    End Function

    Public Shared Function GetGroupByCodeDbPass(ByVal Code As String) As CLS_GROUP
        Return GetGroupDbPass(String.Format("select * from Group_ where Code='{0}'", Replace(Code, "'", "''")))
    End Function

    Public Shared Function GetGroupByCodeDbConsoft(ByVal Code As String) As CLS_GROUP
        Return GetGroupDbConsoft(String.Format("select * from Group_ where Code='{0}'", Replace(Code, "'", "''")))
    End Function

    ''' <summary>
    ''' Maps only the first row of the query result. Group is set only after every field has been
    ''' copied, so no rows, a Nothing table or any conversion error, such as a null Code, all give
    ''' Nothing.
    ''' </summary>
    Private Shared Function GetGroupDbPass(ByVal sql As String) As CLS_GROUP
        Dim Group As CLS_GROUP = Nothing
        Dim _GRP As New CLS_GROUP
        Try
            Dim DT As DataTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)
            If DT IsNot Nothing Then
                If DT.Rows.Count > 0 Then
                    Dim Row As DataRow = DT.Rows(0)
                    With _GRP
                        .ID = Row("IdGroup")
                        .Clave = Row("Code")
                        .Descripcion = Row("Description")
                        ' Null columns get fixed defaults: level 99, days 1 to 31, both times
                        ' "00:00" and AllowedDays "0000000".
                        .m_NIVEL = IIf(IsDBNull(Row("Lvl")), 99, Row("Lvl"))
                        .m_DIAINI = IIf(IsDBNull(Row("DayIni")), 1, Row("DayIni"))
                        .m_DIAFIN = IIf(IsDBNull(Row("DayFin")), 31, Row("DayFin"))
                        .m_HORAINI = IIf(IsDBNull(Row("InitTime")), "00:00", Row("InitTime"))
                        .m_HORAFIN = IIf(IsDBNull(Row("FinalTime")), "00:00", Row("FinalTime"))
                        .m_DIAS = IIf(IsDBNull(Row("AllowedDays")), "0000000", Row("AllowedDays"))
                        ' Only a blank or missing character gives False, so the "0000000" default
                        ' sets all seven day flags to True, and a string shorter than seven
                        ' characters leaves the remaining flags False.
                        .m_LUNES = IIf(Trim(Mid(.m_DIAS, 1, 1)) = String.Empty, False, True)
                        .m_MARTES = IIf(Trim(Mid(.m_DIAS, 2, 1)) = String.Empty, False, True)
                        .m_MIERCOLES = IIf(Trim(Mid(.m_DIAS, 3, 1)) = String.Empty, False, True)
                        .m_JUEVES = IIf(Trim(Mid(.m_DIAS, 4, 1)) = String.Empty, False, True)
                        .m_VIERNES = IIf(Trim(Mid(.m_DIAS, 5, 1)) = String.Empty, False, True)
                        .m_SABADO = IIf(Trim(Mid(.m_DIAS, 6, 1)) = String.Empty, False, True)
                        .m_DOMINGO = IIf(Trim(Mid(.m_DIAS, 7, 1)) = String.Empty, False, True)
                        Group = _GRP
                    End With
                Else
                    Group = Nothing
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("GET GROUP: " & ex.Message)
        End Try
        Return Group
    End Function

    ''' <summary>
    ''' Same mapping and defaults as GetGroupDbPass, but run against the Consoft connection; being
    ''' public, it accepts any SQL text from callers.
    ''' </summary>
    Public Shared Function GetGroupDbConsoft(ByVal sql As String) As CLS_GROUP
        Dim Group As CLS_GROUP = Nothing
        Dim _GRP As New CLS_GROUP
        Try
            Dim DT As DataTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG_CORP.DbConsoftConnectionString)
            If DT IsNot Nothing Then
                If DT.Rows.Count > 0 Then
                    Dim Row As DataRow = DT.Rows(0)
                    With _GRP
                        .ID = Row("IdGroup")
                        .Clave = Row("Code")
                        .Descripcion = Row("Description")
                        .m_NIVEL = IIf(IsDBNull(Row("Lvl")), 99, Row("Lvl"))
                        .m_DIAINI = IIf(IsDBNull(Row("DayIni")), 1, Row("DayIni"))
                        .m_DIAFIN = IIf(IsDBNull(Row("DayFin")), 31, Row("DayFin"))
                        .m_HORAINI = IIf(IsDBNull(Row("InitTime")), "00:00", Row("InitTime"))
                        .m_HORAFIN = IIf(IsDBNull(Row("FinalTime")), "00:00", Row("FinalTime"))
                        .m_DIAS = IIf(IsDBNull(Row("AllowedDays")), "0000000", Row("AllowedDays"))
                        .m_LUNES = IIf(Trim(Mid(.m_DIAS, 1, 1)) = String.Empty, False, True)
                        .m_MARTES = IIf(Trim(Mid(.m_DIAS, 2, 1)) = String.Empty, False, True)
                        .m_MIERCOLES = IIf(Trim(Mid(.m_DIAS, 3, 1)) = String.Empty, False, True)
                        .m_JUEVES = IIf(Trim(Mid(.m_DIAS, 4, 1)) = String.Empty, False, True)
                        .m_VIERNES = IIf(Trim(Mid(.m_DIAS, 5, 1)) = String.Empty, False, True)
                        .m_SABADO = IIf(Trim(Mid(.m_DIAS, 6, 1)) = String.Empty, False, True)
                        .m_DOMINGO = IIf(Trim(Mid(.m_DIAS, 7, 1)) = String.Empty, False, True)
                        Group = _GRP
                    End With
                Else
                    Group = Nothing
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("GET GROUP: " & ex.Message)
        End Try
        Return Group
    End Function

    ''' <summary>
    ''' Maps a row the caller already holds, with the same defaults as the query mappers, and
    ''' returns Nothing for a Nothing row.
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal row As DataRow) As CLS_GROUP
        Dim Group As CLS_GROUP = Nothing
        Dim _GRP As New CLS_GROUP
        Try
            If row IsNot Nothing Then
                With _GRP
                    .ID = row("IdGroup")
                    .Clave = row("Code")
                    .Descripcion = row("Description")
                    .m_NIVEL = IIf(IsDBNull(row("Lvl")), 99, row("Lvl"))
                    .m_DIAINI = IIf(IsDBNull(row("DayIni")), 1, row("DayIni"))
                    .m_DIAFIN = IIf(IsDBNull(row("DayFin")), 31, row("DayFin"))
                    .m_HORAINI = IIf(IsDBNull(row("InitTime")), "00:00", row("InitTime"))
                    .m_HORAFIN = IIf(IsDBNull(row("FinalTime")), "00:00", row("FinalTime"))
                    .m_DIAS = IIf(IsDBNull(row("AllowedDays")), "0000000", row("AllowedDays"))
                    .m_LUNES = IIf(Trim(Mid(.m_DIAS, 1, 1)) = String.Empty, False, True)
                    .m_MARTES = IIf(Trim(Mid(.m_DIAS, 2, 1)) = String.Empty, False, True)
                    .m_MIERCOLES = IIf(Trim(Mid(.m_DIAS, 3, 1)) = String.Empty, False, True)
                    .m_JUEVES = IIf(Trim(Mid(.m_DIAS, 4, 1)) = String.Empty, False, True)
                    .m_VIERNES = IIf(Trim(Mid(.m_DIAS, 5, 1)) = String.Empty, False, True)
                    .m_SABADO = IIf(Trim(Mid(.m_DIAS, 6, 1)) = String.Empty, False, True)
                    .m_DOMINGO = IIf(Trim(Mid(.m_DIAS, 7, 1)) = String.Empty, False, True)
                    ' FechaCreacion gets no null default, so a null value makes CDate fail; the
                    ' error is shown and the method returns Nothing because Group is not yet set.
                    .m_CreateDate = CDate(row("FechaCreacion"))
                    Group = _GRP
                End With
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("GET GROUP: " & ex.Message)
        End Try
        Return Group
    End Function
End Class
End Namespace
