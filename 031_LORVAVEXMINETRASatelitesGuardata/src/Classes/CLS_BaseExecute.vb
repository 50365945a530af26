' Base for command-line options. ExecuteOption records the caller's Id and path, parses the
' space-separated argument string, loads the shared configuration and logs the user in. It then
' hands the uppercased option key to MenuOptions, which subclasses override to do the work.
' Arguments are user, password and option, then any extras, which go into ParameterList for the
' subclass. Any exception along that path is caught and returned as a Response with OK False and
' the message, so callers check the Response instead of catching.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes
''' <summary>
''' Esta clase permitirá el correcto funcionamiento de las opciones que recibe el executable vía comandos
''' </summary>
''' <creation date>05/03/2018</creation>
''' <remarks>cada comando que ejecute el usuario deberá estar herdado de esta clase</remarks>
Public Class CLS_BaseExecute

#Region "Constructor"
    Public Sub New()
        ParameterList = New List(Of String)
    End Sub
#End Region

#Region "Atributos"
    ''' <summary>
    ''' Never cleared, so reusing one instance for several ExecuteOption calls appends each call's
    ''' extra arguments after the previous ones.
    ''' </summary>
    Protected ParameterList As List(Of String)
    Private m_Id As String
    Private m_ExecutionPath As String
    Private m_Response As CLS_ServerZeroClient.Response
#End Region

#Region "Propiedades"
    Protected ReadOnly Property Id As String
        Get
            Return m_Id
        End Get
    End Property

    Protected ReadOnly Property ExecutionPath As String
        Get
            Return m_ExecutionPath
        End Get
    End Property

    ''' <summary>
    ''' Both overridable names feed LoadConfig: ProductName becomes the global product name and
    ''' system key, and FileSysName is passed to the CLS_Config99 constructor.
    ''' </summary>
    Protected Overridable ReadOnly Property ProductName As String
        Get
            Return "Minetra"
        End Get
    End Property

    Protected Overridable ReadOnly Property FileSysName As String
        Get
            Return "LORVAVEX"
        End Get
    End Property

    Protected ReadOnly Property Response As CLS_ServerZeroClient.Response
        Get
            Return m_Response
        End Get
    End Property

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Example: "user1 pw importar a b" splits into five parts; "user1" and "pw" become the
    ''' credentials, "a" and "b" go to ParameterList, and "IMPORTAR" is returned. Splitting is on
    ''' single spaces, so a double space yields an empty part that shifts every later position.
    ''' </summary>
    Private Function VerifyParameters(ByVal Args As String, ByVal Path As String) As String
        Try
            If String.IsNullOrWhiteSpace(Args) Then Throw New Exception("No se recibieron los parámetros necesarios")
            Dim ParamList As String() = Args.Split(New Char() {" "c})
            If ParamList Is Nothing OrElse ParamList.Length < 2 Then Throw New Exception("No se recibieron las credenciales del usuario.")
            If ParamList Is Nothing OrElse ParamList.Length < 3 Then Throw New Exception("No se recibió la opción a ejecutar.")
            If ParameterList Is Nothing Then ParameterList = New List(Of String)
            ' Extras are added before configuration and login, so they are already in
            ' ParameterList even if a later step fails.
            For i = 3 To ParamList.Length - 1
                ParameterList.Add(ParamList(i))
            Next


            'Carga la configuración
            LoadConfig(Path)

            'Carga el usuario
            Login(ParamList(0), ParamList(1))

            ' Trim follows ToUpper, so MenuOptions implementations compare keys in upper case.
            Return ParamList(2).ToUpper.Trim
        Catch ex As Exception
            Throw New Exception(String.Format("VerifyParameters: {0}", ex.Message))
        End Try
    End Function

    Private Sub LoadConfig(Path As String)
        Try
            'Carga la configuración
            [GLOBAL].SateliteProductName = Me.ProductName
            ' Product name and file version are refreshed on every call, even when the
            ' configuration is already loaded.
            [GLOBAL].SateliteProductVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion

            ' The configuration is read only when CONFIG is missing or its SystemConnectionString
            ' is empty; otherwise the loaded one is kept and Path is ignored.
            If [GLOBAL].CONFIG Is Nothing OrElse String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                If String.IsNullOrWhiteSpace(Path) Then
                    [GLOBAL].CONFIG = New CLS_Config99(Me.FileSysName)
                Else
                    [GLOBAL].CONFIG = New CLS_Config99(Me.FileSysName, Path)
                End If

                [GLOBAL].CONFIG.Read()

                [GLOBAL].CONFIG.CONN_STRING_SIST = [GLOBAL].CONFIG.EstuderConnectionString
                [GLOBAL].CONFIG.CONN_STRING_PASS = [GLOBAL].CONFIG.PassConnectionString
                [GLOBAL].CONFIG.CONN_STRING_BOOK = [GLOBAL].CONFIG.SystemConnectionString

                [GLOBAL].CONFIG.CLAVE_SISTEMA = [GLOBAL].SateliteProductName

            End If
        Catch ex As Exception
            Throw New Exception(String.Format("LoadConfig: {0}", ex.Message))
        End Try
    End Sub

    Private Sub Login(ByVal Login As String, ByVal Password As String)
        Try
            ' Connectivity is checked before the credentials, so a missing database is reported
            ' even when the login is blank. The login must not be blank or whitespace, while the
            ' password only has to be non-empty.
            If Not SqlHelper.VerifyDatabaseConnection([GLOBAL].CONFIG.SystemConnectionString) Then Throw New Exception("No fue posible conectarse a la base de datos.")
            If String.IsNullOrWhiteSpace(Login) OrElse String.IsNullOrEmpty(Password) Then Throw New Exception("No se recibieron las credenciales del usuario.")
            ' On success the user object is stored in the shared [GLOBAL].gUsuario.
            If CLS_USUARIO.ExistUsuario_(Login, Password) Then
                [GLOBAL].gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(Login)
            Else
                Throw New Exception("El usuario especificado no existe, favor de verificar los datos.")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Login: {0}", ex.Message))
        End Try
    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Each call starts a new Response; a subclass writes its results into that object through the
    ''' Response property.
    ''' </summary>
    Public Function ExecuteOption(ByVal Id As String, ByVal Args As String, ByVal Path As String) As CLS_ServerZeroClient.Response
        m_Response = New CLS_ServerZeroClient.Response
        Try
            m_Id = Id
            m_ExecutionPath = Path
            MenuOptions(VerifyParameters(Args, Path))
        Catch ex As Exception
            ' Messages nest their method prefixes; for example, an unknown user arrives as
            ' "VerifyParameters: Login: El usuario especificado no existe, favor de verificar los
            ' datos."
            If m_Response Is Nothing Then m_Response = New CLS_ServerZeroClient.Response
            m_Response.OK = False
            m_Response.Description = ex.Message
        Finally
            If m_Response Is Nothing Then
                m_Response = New CLS_ServerZeroClient.Response
                m_Response.OK = False
                m_Response.Description = "Error no especificado."
            End If
        End Try

        Return m_Response
    End Function

    ''' <summary>
    ''' Subclasses override this to dispatch on OptionKey; the base version throws, and
    ''' ExecuteOption reports that as a failed Response.
    ''' </summary>
    Protected Overridable Sub MenuOptions(ByVal OptionKey As String)
        Throw New NotImplementedException("No se ha implementado el menú de opciones")
    End Sub

#End Region

End Class
End Namespace
