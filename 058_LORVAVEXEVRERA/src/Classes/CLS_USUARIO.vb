Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes
    ''' <summary>
    ''' A user of the Pass database (table dbTABPASS), with the position (DBTABPUESS) and the group
    ''' (DBREL_GROUP_USER, DBGROUPS) it belongs to. The password is kept decoded in Password and
    ''' encoded with Funciones.Codifica_ in the PASET column.
    ''' </summary>
    Public Class CLS_USUARIO
        Inherits CLS_ELEMENTO

        ''' <summary>
        ''' Columns of the user with the codes of its position and group.
        ''' </summary>
        Private Const SelectUser As String = "SELECT U.ID, U.INICPW, U.NOMBREPW, U.LOGIN, U.PASET, U.PUESTO, U.NIVEL, U.DIAINI, U.DIAFIN, U.HORAINI, U.HORAFIN, U.DIAS," &
            " U.EMAIL, U.CODIGO, U.IDJEFE, U.USAR_EMAIL, U.TELEFONO, P.CVEPUESS AS POSITIONCODE, G.ID AS GROUPID, G.GROUP_NAME AS GROUPCODE" &
            " FROM dbTABPASS U LEFT JOIN DBTABPUESS P ON P.ID = U.PUESTO" &
            " LEFT JOIN DBREL_GROUP_USER R ON R.INICPW = U.INICPW LEFT JOIN DBGROUPS G ON G.GROUP_NAME = R.GROUP_NAME"

        Public Sub New()
            m_PERMISOS = New CLS_PERMISOS()
        End Sub

#Region "Propiedades"
        Public Property ID As Integer
        Public Property Nombre As String = String.Empty
        Public Property Iniciales As String = String.Empty
        Public Property Login As String = String.Empty
        Public Property Password As String = String.Empty
        ''' <summary>
        ''' Id of the user's position (DBTABPUESS.ID).
        ''' </summary>
        Public Property Puesto As Integer
        Public Property PositionCode As String = String.Empty
        Public Property GroupId As Integer
        Public Property GroupCode As String = String.Empty
        Public Property Codigo As String = String.Empty
        ''' <summary>
        ''' Id of the user's chief, whose subordinates carry his Id here.
        ''' </summary>
        Public Property IdJefe As Integer
        ''' <summary>
        ''' Session text that the host records at login.
        ''' </summary>
        Public Property IniSesion As String = String.Empty
#End Region

#Region "Consultas"
        Public Shared Function ExistUsuario_(ByVal Login As String, ByVal Password As String) As Boolean
            Return ExistUsuario_(Login, Password, [GLOBAL].CONFIG.PassConnectionString)
        End Function

        ''' <summary>
        ''' The password matches in either of its two encoded forms, the legacy one or the AES one
        ''' compared case-sensitively.
        ''' </summary>
        Public Shared Function ExistUsuario_(ByVal Login As String, ByVal Password As String, ByVal PassConnectionString As String) As Boolean
            Dim Parameters As New Hashtable From {
                {"@LOGIN", If(Login, String.Empty)},
                {"@OLDPASET", Funciones.Codifica_(If(Password, String.Empty), True)},
                {"@PASET", Funciones.Codifica_(If(Password, String.Empty))}}
            Dim Table As DataTable = SqlHelper.ExecuteDatatable("SELECT ID, LOGIN, PASET FROM dbTABPASS WHERE LOGIN = @LOGIN" &
                                                                " AND (PASET = @OLDPASET OR PASET COLLATE SQL_Latin1_General_CP1_CS_AS = @PASET)",
                                                                Parameters, PassConnectionString, 30)
            Return Table IsNot Nothing AndAlso Table.Rows.Count > 0
        End Function

        Public Shared Function GetUsuaurioByLogin_(ByVal Login As String) As CLS_USUARIO
            Return GetUsuario(" WHERE U.LOGIN = @VALUE", Login, UsersConnectionString())
        End Function

        Public Shared Function GetUsuaurioByIniciales_(ByVal Iniciales As String) As CLS_USUARIO
            Return GetUsuario(" WHERE U.INICPW = @VALUE", Iniciales, UsersConnectionString())
        End Function

        Public Shared Function GetUsuaurioByInicialesDbPass(ByVal Iniciales As String) As CLS_USUARIO
            Return GetUsuario(" WHERE U.INICPW = @VALUE", Iniciales, [GLOBAL].CONFIG.PassConnectionString)
        End Function

        ''' <summary>
        ''' The user whose Active Directory account has this GUID (column ADGUID).
        ''' </summary>
        Public Shared Function GetUsuarioByActiveDirectoryGUID_(ByVal ActiveDirectoryGuid As Guid) As CLS_USUARIO
            Return GetUsuario(" WHERE U.ADGUID = @VALUE", ActiveDirectoryGuid.ToString(), UsersConnectionString())
        End Function

        ''' <summary>
        ''' The user with the lowest Id, taken when a project has no signed-in user yet.
        ''' </summary>
        Public Shared Function GetFirstUser() As CLS_USUARIO
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(SelectUser & " ORDER BY U.ID", [GLOBAL].CONFIG.PassConnectionString)
            If Table Is Nothing OrElse Table.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(Table.Rows(0))
        End Function

        ''' <summary>
        ''' True when a user with these initials exists in the database of ConnectionString.
        ''' </summary>
        Public Shared Function GetUsuarioByInicialConexion(ByVal Iniciales As String, ByVal ConnectionString As String) As Boolean
            Dim Table As DataTable = SqlHelper.ExecuteDatatable("SELECT ID FROM dbTABPASS WHERE INICPW = @INICPW",
                                                                New Hashtable From {{"@INICPW", If(Iniciales, String.Empty)}}, ConnectionString, 30)
            Return Table IsNot Nothing AndAlso Table.Rows.Count > 0
        End Function

        Public Shared Function GetAllUsuarioDbPass() As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT ID, INICPW, NOMBREPW, LOGIN, EMAIL FROM dbTABPASS ORDER BY NOMBREPW", [GLOBAL].CONFIG.PassConnectionString)
        End Function

        ''' <summary>
        ''' Users (with their EMAIL) of the position whose code is Clave.
        ''' </summary>
        Public Shared Function GetAllUserByClavePuesto_(ByVal Clave As String) As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT U.ID, U.INICPW, U.NOMBREPW, U.LOGIN, U.EMAIL FROM dbTABPASS U INNER JOIN DBTABPUESS P ON P.ID = U.PUESTO WHERE P.CVEPUESS = @CLAVE",
                                              New Hashtable From {{"@CLAVE", If(Clave, String.Empty)}}, UsersConnectionString(), 30)
        End Function

        ''' <summary>
        ''' Users (with their EMAIL) of the group whose name is Clave.
        ''' </summary>
        Public Shared Function GetAllUserByClaveGroups_(ByVal Clave As String) As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT U.ID, U.INICPW, U.NOMBREPW, U.LOGIN, U.EMAIL FROM dbTABPASS U INNER JOIN DBREL_GROUP_USER R ON R.INICPW = U.INICPW WHERE R.GROUP_NAME = @CLAVE",
                                              New Hashtable From {{"@CLAVE", If(Clave, String.Empty)}}, UsersConnectionString(), 30)
        End Function

        ''' <summary>
        ''' Stores NewPassword, encoded, for the user with this login and e-mail.
        ''' </summary>
        Public Shared Function ResetUserPassword(ByVal Correo As String, ByVal Login As String, ByVal NewPassword As String) As Integer
            Using Connection As New SqlConnection([GLOBAL].CONFIG.PassConnectionString)
                Connection.Open()
                Using Command As New SqlCommand("UPDATE dbTABPASS SET PASET = @PASET WHERE LOGIN = @LOGIN AND ISNULL(EMAIL, '') = @EMAIL", Connection)
                    Command.Parameters.AddWithValue("@PASET", Funciones.Codifica_(If(NewPassword, String.Empty)))
                    Command.Parameters.AddWithValue("@LOGIN", If(Login, String.Empty))
                    Command.Parameters.AddWithValue("@EMAIL", If(Correo, String.Empty))
                    Return SqlHelper.ExecuteNonQuery(Command, [GLOBAL].CONFIG.PassConnectionString)
                End Using
            End Using
        End Function
#End Region

#Region "Subordinados"
        ''' <summary>
        ''' The initials of Usuario and of every user below him (by IDJEFE), comma-separated.
        ''' </summary>
        Public Function GetInicialesYSusSubordinados(ByVal Usuario As CLS_USUARIO) As String
            Return String.Join(",", GetSubordinados(Usuario).Select(Function(u) u.Iniciales))
        End Function

        ''' <summary>
        ''' The logins of Usuario and of every user below him (by IDJEFE), comma-separated.
        ''' </summary>
        Public Function GetLoginYSusSubordinados(ByVal Usuario As CLS_USUARIO) As String
            Return String.Join(",", GetSubordinados(Usuario).Select(Function(u) u.Login))
        End Function

        Private Shared Function GetSubordinados(ByVal Usuario As CLS_USUARIO) As List(Of CLS_USUARIO)
            Dim Result As New List(Of CLS_USUARIO)
            If Usuario Is Nothing Then Return Result
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(SelectUser, UsersConnectionString())
            Dim All As List(Of CLS_USUARIO) = Table.Rows.Cast(Of DataRow).Select(Function(r) GetEntityObject(r)).ToList()
            Result.Add(Usuario)
            Dim i As Integer = 0
            ' Breadth first, so a chain of chiefs of any depth is followed; each user enters once.
            Do While i < Result.Count
                Dim Chief As Integer = Result(i).ID
                For Each Subordinado In All.Where(Function(u) u.IdJefe = Chief AndAlso u.ID <> Chief)
                    If Not Result.Any(Function(u) u.ID = Subordinado.ID) Then Result.Add(Subordinado)
                Next
                i += 1
            Loop
            Return Result
        End Function
#End Region

#Region "Alta en otro proyecto"
        ''' <summary>
        ''' Adds this user (initials, name, login, encoded password, position, e-mail) to the Pass
        ''' database of ConnectionString and returns its new Id.
        ''' </summary>
        Public Function Insert2User(ByVal ConnectionString As String) As Integer
            Return CopyUser("INSERT INTO dbTABPASS (INICPW, NOMBREPW, LOGIN, PASET, PUESTO, EMAIL) VALUES (@INICPW, @NOMBREPW, @LOGIN, @PASET, @PUESTO, @EMAIL)", ConnectionString)
        End Function

        ''' <summary>
        ''' Writes this user over the one with its initials in the Pass database of ConnectionString
        ''' and returns that user's Id.
        ''' </summary>
        Public Function Update2User(ByVal ConnectionString As String) As Integer
            Return CopyUser("UPDATE dbTABPASS SET NOMBREPW = @NOMBREPW, LOGIN = @LOGIN, PASET = @PASET, PUESTO = @PUESTO, EMAIL = @EMAIL WHERE INICPW = @INICPW", ConnectionString)
        End Function

        Private Function CopyUser(ByVal Statement As String, ByVal ConnectionString As String) As Integer
            Dim Parameters As New Hashtable From {
                {"@INICPW", Iniciales}, {"@NOMBREPW", Nombre}, {"@LOGIN", Login},
                {"@PASET", Funciones.Codifica_(If(Password, String.Empty))}, {"@PUESTO", Puesto}, {"@EMAIL", If(m_EMAIL, String.Empty)}}
            SqlHelper.ExecuteDatatable(Statement, Parameters, ConnectionString, 30)
            Dim Table As DataTable = SqlHelper.ExecuteDatatable("SELECT ID FROM dbTABPASS WHERE INICPW = @INICPW", Parameters, ConnectionString, 30)
            Return CInt(Table.Rows(0)("ID"))
        End Function
#End Region

#Region "Lectura"
        ''' <summary>
        ''' Users are read from the central (Minetra) database when the corporate configuration
        ''' names one, otherwise from the project's Pass database.
        ''' </summary>
        Private Shared Function UsersConnectionString() As String
            If [GLOBAL].LoadFromDbMinetra Then Return [GLOBAL].CONFIG_CORP.DbMinetraConnectionString
            Return [GLOBAL].CONFIG.PassConnectionString
        End Function

        Private Shared Function GetUsuario(ByVal Where As String, ByVal Value As String, ByVal ConnectionString As String) As CLS_USUARIO
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(SelectUser & Where, New Hashtable From {{"@VALUE", If(Value, String.Empty)}}, ConnectionString, 30)
            If Table Is Nothing OrElse Table.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(Table.Rows(0))
        End Function

        ''' <summary>
        ''' Null columns fall back to level 99, days 1 to 31, hours 00:00:00 to 23:59:59 and every
        ''' weekday. As for positions, a non-blank character of DIAS marks that weekday, Monday
        ''' first.
        ''' </summary>
        Private Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_USUARIO
            Dim Usuario As New CLS_USUARIO
            With Usuario
                .ID = CInt(Row("ID"))
                .Iniciales = ColumnText(Row, "INICPW")
                .Nombre = ColumnText(Row, "NOMBREPW")
                .Login = ColumnText(Row, "LOGIN")
                .Password = If(ColumnText(Row, "PASET") = String.Empty, String.Empty, Funciones.Decodifica_(ColumnText(Row, "PASET")))
                .Puesto = CInt(IIf(IsDBNull(Row("PUESTO")), 0, Row("PUESTO")))
                .Codigo = ColumnText(Row, "CODIGO")
                .IdJefe = CInt(IIf(IsDBNull(Row("IDJEFE")), 0, Row("IDJEFE")))
                .m_EMAIL = ColumnText(Row, "EMAIL")
                .m_TELEFONO = ColumnText(Row, "TELEFONO")
                .m_UseEmail = CInt(IIf(IsDBNull(Row("USAR_EMAIL")), 0, Row("USAR_EMAIL")))
                .PositionCode = ColumnText(Row, "POSITIONCODE")
                .GroupId = CInt(IIf(IsDBNull(Row("GROUPID")), 0, Row("GROUPID")))
                .GroupCode = ColumnText(Row, "GROUPCODE")
                .m_NIVEL = CInt(IIf(IsDBNull(Row("NIVEL")), 99, Row("NIVEL")))
                .m_DIAINI = CInt(IIf(IsDBNull(Row("DIAINI")), 1, Row("DIAINI")))
                .m_DIAFIN = CInt(IIf(IsDBNull(Row("DIAFIN")), 31, Row("DIAFIN")))
                .m_HORAINI = CDate(IIf(IsDBNull(Row("HORAINI")), "00:00:00", Row("HORAINI")))
                .m_HORAFIN = CDate(IIf(IsDBNull(Row("HORAFIN")), "23:59:59", Row("HORAFIN")))
                .m_DIAS = CStr(IIf(IsDBNull(Row("DIAS")), "1111111", Row("DIAS")))
                .m_LUNES = Trim(Mid(.m_DIAS, 1, 1)) <> String.Empty
                .m_MARTES = Trim(Mid(.m_DIAS, 2, 1)) <> String.Empty
                .m_MIERCOLES = Trim(Mid(.m_DIAS, 3, 1)) <> String.Empty
                .m_JUEVES = Trim(Mid(.m_DIAS, 4, 1)) <> String.Empty
                .m_VIERNES = Trim(Mid(.m_DIAS, 5, 1)) <> String.Empty
                .m_SABADO = Trim(Mid(.m_DIAS, 6, 1)) <> String.Empty
                .m_DOMINGO = Trim(Mid(.m_DIAS, 7, 1)) <> String.Empty
                .m_existe = True
            End With
            Return Usuario
        End Function

        Private Shared Function ColumnText(ByVal Row As DataRow, ByVal Column As String) As String
            Return If(IsDBNull(Row(Column)), String.Empty, CStr(Row(Column)).Trim)
        End Function
#End Region

    End Class
End Namespace
