' Holds the connection settings for the system, pass, estuder, Consoft and license databases,
' along with license and project identifiers, and keeps them in an XML file. The whole file text
' is AES-256 encrypted, and each value attribute is also encrypted on its own with
' CLS_Encryption.Encrypt. A constructor fixes the file path and Init empties every setting. Read
' then either decrypts and parses the file or builds a default document and writes it out, filling
' the properties through LoadConfigFromDoc. Save pushes the properties back into the same
' in-memory XmlDocument, so it relies on Read or LoadXMLSchema having built that document first.
Imports System.Xml
Imports System.IO
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper


Namespace BusinessLayer
Public Class CLS_ConfigCorp
    ''' <summary>
    ''' Chooses SQL login or Windows authentication by whether Username is empty. For example,
    ''' Server " srv ", Username "sa", Password "pw" and DbSystem "db" give
    ''' server=srv;UID=sa;PWD=pw;database=db. An empty Username gives
    ''' server=srv;database=db;Integrated Security=true and ignores Password. Every part is trimmed,
    ''' so none may be Nothing; Init starts them all as empty strings.
    ''' </summary>
    Public ReadOnly Property SystemConnectionString As String
        Get
            If Not String.IsNullOrEmpty(Username) Then
                Return DB_SistemaConnectionString(Server.Trim, Username.Trim, Password.Trim, DbSystem.Trim)
            Else
                Return DB_SistemaConnectionString(Server.Trim, DbSystem.Trim)

            End If
        End Get
    End Property

    ''' <summary>
    ''' Same rule as SystemConnectionString, keyed on UsernamePassword and built from the pass
    ''' server, credentials and database.
    ''' </summary>
    Public ReadOnly Property PassConnectionString As String
        Get
            If Not String.IsNullOrEmpty(UsernamePassword) Then
                Return DB_SistemaConnectionString(ServerPassword.Trim, UsernamePassword.Trim, PasswordPassword.Trim, DbPass.Trim)
            Else
                Return DB_SistemaConnectionString(ServerPassword.Trim, DbPass.Trim)

            End If
        End Get
    End Property

    ''' <summary>
    ''' Same rule as SystemConnectionString, keyed on UsernameEstuder and built from the estuder
    ''' server, credentials and database.
    ''' </summary>
    Public ReadOnly Property EstuderConnectionString As String
        Get
            If Not String.IsNullOrEmpty(UsernameEstuder) Then
                Return DB_SistemaConnectionString(ServerEstuder.Trim, UsernameEstuder.Trim, PasswordEstuder.Trim, DbEstuder.Trim)
            Else
                Return DB_SistemaConnectionString(ServerEstuder.Trim, DbEstuder.Trim)

            End If
        End Get
    End Property

    ''' <summary>
    ''' Same rule as SystemConnectionString, keyed on DbConsoftUser; this is also the value
    ''' DbMinetraConnectionString returns.
    ''' </summary>
    Public ReadOnly Property DbConsoftConnectionString As String
        Get
            If Not String.IsNullOrEmpty(DbConsoftUser) Then
                Return DB_SistemaConnectionString(DbConsoftServer.Trim, DbConsoftUser.Trim, DbConsoftPassword.Trim, DbConsoftDataBase.Trim)
            Else
                Return DB_SistemaConnectionString(DbConsoftServer.Trim, DbConsoftDataBase.Trim)

            End If
        End Get
    End Property
    ''' <summary>
    ''' These are snapshots of the computed connection strings, taken at the end of
    ''' LoadConfigFromDoc (BOOK holds the estuder one). They stay empty until a file is loaded and
    ''' do not follow later property changes.
    ''' </summary>
    Public CONN_STRING_SIST As String = String.Empty
    Public CONN_STRING_PASS As String = String.Empty
    Public CONN_STRING_BOOK As String = String.Empty
    Public CONN_STRING_CONSOFT As String = String.Empty
    ''' <summary>
    ''' Unlike the other connection strings, there is no integrated-security branch here, so an
    ''' empty LicenseUsername and LicensePassword still produce UID=;PWD= in the result.
    ''' </summary>
    Public ReadOnly Property LicenseConnectionString As String
        Get
            Return DB_SistemaConnectionString(
                LicenseServer.Trim,
                LicenseUsername.Trim,
                LicensePassword.Trim,
                DbLicense.Trim)
        End Get
    End Property
    ''' <summary>
    ''' LoadConfigFromDoc fills only the system, pass, book and Consoft snapshots, so these two keep
    ''' whatever a caller assigns, Nothing by default.
    ''' </summary>
    Public CONN_STRING_LICENSE As String
    Public CONN_STRING_CFD As String
    ''' <summary>
    ''' Captured once at construction, so later changes of the process working directory are not
    ''' reflected here.
    ''' </summary>
    Public PATH_STRING As String = Environment.CurrentDirectory
    Public CLAVE_SISTEMA As String = String.Empty

    ''' <summary>
    ''' Looks for the file in the process working directory under the fixed name, with no prefix.
    ''' </summary>
    Public Sub New()
        ConfigFileName = Path.Combine(Environment.CurrentDirectory, "procnasaCorporateConfig.xml")
        Init()
    End Sub

    ''' <summary>
    ''' Prefixes the fixed name with SystemName and places the file beside the application
    ''' executable via Application.StartupPath; for SystemName "ABC" the file is
    ''' ABCprocnasaCorporateConfig.xml.
    ''' </summary>
    Public Sub New(SystemName As String)
        ConfigFileName = Path.Combine(Application.StartupPath, SystemName & "procnasaCorporateConfig.xml")
        Init()
    End Sub

    ''' <summary>
    ''' The Path parameter hides System.IO.Path inside this constructor, which is why the Combine
    ''' call is written fully qualified.
    ''' </summary>
    Public Sub New(SystemName As String, Path As String)
        ConfigFileName = System.IO.Path.Combine(Path, SystemName & "procnasaCorporateConfig.xml")
        Init()
    End Sub

#Region "Properties"
    Public Property ConfigFileName As String
    Public Property Server As String
    Public Property Username As String
    Public Property Password As String
    Public Property DbSystem As String
    Public Property ServerPassword As String
    Public Property UsernamePassword As String
    Public Property PasswordPassword As String
    Public Property DbPass As String
    Public Property ServerEstuder As String
    Public Property UsernameEstuder As String
    Public Property PasswordEstuder As String
    Public Property DbEstuder As String
    Public Property LicenseServer As String
    Public Property LicenseUsername As String
    Public Property LicensePassword As String
    Public Property DbLicense As String

    Public Property DbConsoftServer As String
    Public Property DbConsoftUser As String
    Public Property DbConsoftPassword As String
    Public Property DbConsoftDataBase As String

    ''' <summary>
    ''' The corporate (Minetra) database is the one kept under the Consoft keys.
    ''' </summary>
    Public ReadOnly Property DbMinetraServer As String
        Get
            Return DbConsoftServer
        End Get
    End Property

    Public ReadOnly Property DbMinetraConnectionString As String
        Get
            Return DbConsoftConnectionString
        End Get
    End Property

    Public Property LicenseCode As String
    Public Property ProjectCode As String
    Public Property ProjectName As String
    Public Property LicenseObjectId As String
    Public Property LicenseSerial As String
#End Region

    ''' <summary>
    ''' Sets every setting to an empty string, so the Trim calls in the connection-string properties
    ''' and the encryption in LoadXMLSchema never see Nothing. Each constructor runs it before any
    ''' file access.
    ''' </summary>
    Private Sub Init()
        Server = String.Empty
        Username = String.Empty
        Password = String.Empty
        DbSystem = String.Empty

        ServerPassword = String.Empty
        UsernamePassword = String.Empty
        PasswordPassword = String.Empty
        DbPass = String.Empty

        ServerEstuder = String.Empty
        UsernameEstuder = String.Empty
        PasswordEstuder = String.Empty
        DbEstuder = String.Empty

        DbConsoftServer = String.Empty
        DbConsoftUser = String.Empty
        DbConsoftPassword = String.Empty
        DbConsoftDataBase = String.Empty

        LicenseServer = String.Empty
        LicenseUsername = String.Empty
        LicensePassword = String.Empty
        DbLicense = String.Empty

        LicenseCode = String.Empty
        ProjectCode = String.Empty
        ProjectName = String.Empty
        LicenseObjectId = String.Empty
        LicenseSerial = String.Empty

    End Sub

    ''' <summary>
    ''' Shared between the load, schema and save routines; Save and SetValuesIntoXMLConfig only edit
    ''' nodes that are already present in it.
    ''' </summary>
    Private XMLConfig As New XmlDocument

    ''' <summary>
    ''' Plain-text counterpart of Read: it loads the file as unencrypted XML, or writes an
    ''' unencrypted default document when the file is missing.
    ''' </summary>
    Private Sub VerifyFileExists()
        If File.Exists(Me.ConfigFileName) Then
            XMLConfig.Load(Me.ConfigFileName)

            ' If configuration file please, load the options from.
            Me.LoadConfigFromDoc()
        Else
            LoadXMLSchema()

            ' Save xmlConfig to disk
            XMLConfig.Save(Me.ConfigFileName)
        End If
    End Sub


    ''' <summary>
    ''' Plain-text counterpart of Save that writes the XML without the whole-file AES-256 layer; the
    ''' value attributes are still encrypted one by one.
    ''' </summary>
    Private Sub Save2()
        SetValuesIntoXMLConfig()

        ' Save xmlConfig to disk
        XMLConfig.Save(Me.ConfigFileName)
    End Sub

    ''' <summary>
    ''' Accepts both the encrypted and the plain form of the file. A plain file is rewritten
    ''' encrypted on disk, while the plain text already read is what gets parsed in this call.
    ''' </summary>
    Public Sub Read()
        'Aqui leyendo el archivo encriptado y encriptamos y salvamos
        If File.Exists(Me.ConfigFileName) Then

            Dim data = File.ReadAllText(Me.ConfigFileName)
            ' Base64 text is taken as the encrypted form and decrypted back to XML before parsing.
            If Funciones.IsBase64String(data) Then
                data = CLS_Encryption.AES256_Decrypt(data)
            Else
                ' The rewrite happens before LoadXml, so the file on disk is replaced by its
                ' encrypted form even if parsing the plain text then throws.
                Dim EncriptedData = CLS_Encryption.AES256_Encrypt(data)
                File.WriteAllText(Me.ConfigFileName, EncriptedData)
            End If


            XMLConfig.LoadXml(data)

            ' If configuration file please, load the options from.
            Me.LoadConfigFromDoc()
        Else

            ' With no file, the default document is built from the current property values, which
            ' are empty after Init unless the caller set them before Read. The properties are not
            ' reloaded in this branch, so the CONN_STRING fields stay as they were.
            LoadXMLSchema()


            Dim DataXml = XMLConfig.InnerXml

            'encriptar 

            DataXml = CLS_Encryption.AES256_Encrypt(DataXml)
            File.WriteAllText(Me.ConfigFileName, DataXml)
        End If


    End Sub

    ''' <summary>
    ''' Writes the current properties over the matching nodes and encrypts the whole XML. Keys
    ''' absent from the loaded document are not added, so a file that lacks a key still lacks it
    ''' after Save.
    ''' </summary>
    Public Sub Save()

        SetValuesIntoXMLConfig()

        'encriptar el xml
        Dim DataXml = XMLConfig.InnerXml
        Dim EncriptedXML = CLS_Encryption.AES256_Encrypt(DataXml)
        File.WriteAllText(Me.ConfigFileName, EncriptedXML)

    End Sub

    ''' <summary>
    ''' Builds the full default document from scratch, replacing whatever XMLConfig held, with every
    ''' value encrypted through GetAttribute. The three empty connection-string elements are written
    ''' but are never read by LoadConfigFromDoc.
    ''' </summary>
    Public Sub LoadXMLSchema()

        Dim xmlSchema As New StringBuilder("<?xml version=""1.0"" encoding=""utf-8""?>")
        xmlSchema.Append("<procnasaCorporateConfig>")
        xmlSchema.Append("<systemCorpConnectionString/>")
        xmlSchema.Append("<passConnectionStringCorp/>")
        xmlSchema.Append("<estuderConnectionString/>")
        xmlSchema.Append("<appSettings>")
        ' The {0} placeholders receive a double quote from the format argument, so an encrypted
        ' Server value X yields <add key="server" value="X"/>.
        xmlSchema.AppendFormat("<add key=""server"" value={0}" & GetAttribute(Me.Server) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""user"" value={0}" & GetAttribute(Me.Username) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""password"" value={0}" & GetAttribute(Me.Password) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""passServer"" value={0}" & GetAttribute(Me.ServerPassword) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""passUser"" value={0}" & GetAttribute(Me.UsernamePassword) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""passPassword"" value={0}" & GetAttribute(Me.PasswordPassword) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""estuderServer"" value={0}" & GetAttribute(Me.ServerEstuder) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""estuderUser"" value={0}" & GetAttribute(Me.UsernameEstuder) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""estuderPassword"" value={0}" & GetAttribute(Me.PasswordEstuder) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""dataBase"" value={0}" & GetAttribute(Me.DbSystem) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""passDataBase"" value={0}" & GetAttribute(Me.DbPass) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""estuderDataBase"" value={0}" & GetAttribute(Me.DbEstuder) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""license"" value={0}" & GetAttribute(Me.LicenseCode) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""projectCode"" value={0}" & GetAttribute(Me.ProjectCode) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""projectName"" value={0}" & GetAttribute(Me.ProjectName) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""licenseId"" value={0}" & GetAttribute(Me.LicenseObjectId) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""licenseSerial"" value={0}" & GetAttribute(Me.LicenseSerial) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""consoftServer"" value={0}" & GetAttribute(Me.DbConsoftServer) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""consoftUser"" value={0}" & GetAttribute(Me.DbConsoftUser) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""consoftPassword"" value={0}" & GetAttribute(Me.DbConsoftPassword) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""consoftDataBase"" value={0}" & GetAttribute(Me.DbConsoftDataBase) & "{0}/>", """")
        xmlSchema.Append("</appSettings>")

        ' license connection String
        xmlSchema.Append("<licenseConnectionString>")
        ' The license entries reuse the key names server, user and password, but under
        ' licenseConnectionString, so the XPath parent keeps them apart from the appSettings
        ' entries.
        xmlSchema.AppendFormat("<add key=""server"" value={0}" & GetAttribute(Me.LicenseServer) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""user"" value={0}" & GetAttribute(Me.LicenseUsername) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""password"" value={0}" & GetAttribute(Me.LicensePassword) & "{0}/>", """")
        xmlSchema.AppendFormat("<add key=""licenseDataBase"" value={0}" & GetAttribute(Me.DbLicense) & "{0}/>", """")
        xmlSchema.Append("</licenseConnectionString>")
        xmlSchema.Append("</procnasaCorporateConfig>")
        XMLConfig.LoadXml(xmlSchema.ToString)
    End Sub

    ' Functions for internal logic application
    Private Function GetXMLConfigValue(key1 As String, key2 As String, defaultValue As String) As String
        ' Builds an XPath such as procnasaCorporateConfig/appSettings/add[@key='server'] from the
        ' document root. When no element matches, defaultValue is returned; a matching element
        ' must carry a value attribute.
        Dim nodReturn As XmlNode = XMLConfig.SelectSingleNode(key1 & "/add[@key='" & key2 & "']")
        Return If(nodReturn IsNot Nothing, nodReturn.Attributes("value").InnerText, defaultValue)
    End Function

    Private Sub SetXMLConfigValue(key1 As String, key2 As String, value As String)
        Dim nodReturn As XmlNode = XMLConfig.SelectSingleNode(key1 & "/add[@key='" & key2 & "']")

        ' A key missing from the document is skipped without error, which is why Save cannot add
        ' new keys.
        If nodReturn IsNot Nothing Then
            nodReturn.Attributes("value").InnerText = value
        End If
    End Sub

    Public Function Copy() As CLS_Config99

        Return CLS_Reflection.CopyPropertyValues(Me)

    End Function

    ' Inner routines
    Private Sub SetValuesIntoXMLConfig()
        ' Every value is encrypted through GetAttribute before it is stored, mirroring the
        ' GetAttribute2 decryption in LoadConfigFromDoc.
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "server", GetAttribute(Me.Server))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "user", GetAttribute(Me.Username))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "password", GetAttribute(Me.Password))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "dataBase", GetAttribute(Me.DbSystem))

        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "passServer", GetAttribute(Me.ServerPassword))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "passUser", GetAttribute(Me.UsernamePassword))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "passPassword", GetAttribute(Me.PasswordPassword))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "passDataBase", GetAttribute(Me.DbPass))

        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "estuderServer", GetAttribute(Me.ServerEstuder))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "estuderUser", GetAttribute(Me.UsernameEstuder))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "estuderPassword", GetAttribute(Me.PasswordEstuder))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "estuderDataBase", GetAttribute(Me.DbEstuder))

        'consoft

        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "consoftServer", GetAttribute(Me.DbConsoftServer))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "consoftUser", GetAttribute(Me.DbConsoftUser))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "consoftPassword", GetAttribute(Me.DbConsoftPassword))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "consoftDataBase", GetAttribute(Me.DbConsoftDataBase))

        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "license", GetAttribute(Me.LicenseCode))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "projectCode", GetAttribute(Me.ProjectCode))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "projectName", GetAttribute(Me.ProjectName))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "licenseId", GetAttribute(Me.LicenseObjectId))
        SetXMLConfigValue("procnasaCorporateConfig/appSettings", "licenseSerial", GetAttribute(Me.LicenseSerial))

        'license
        SetXMLConfigValue("procnasaCorporateConfig/licenseConnectionString", "server", GetAttribute(Me.LicenseServer))
        SetXMLConfigValue("procnasaCorporateConfig/licenseConnectionString", "user", GetAttribute(Me.LicenseUsername))
        SetXMLConfigValue("procnasaCorporateConfig/licenseConnectionString", "password", GetAttribute(Me.LicensePassword))
        SetXMLConfigValue("procnasaCorporateConfig/licenseConnectionString", "licenseDataBase", GetAttribute(Me.DbLicense))
    End Sub

    ''' <summary>
    ''' Reads each key, decrypts it with GetAttribute2 and assigns the matching property. A missing
    ''' key yields an empty string that still passes through GetAttribute2, and any value that fails
    ''' decryption becomes empty instead of stopping the load.
    ''' </summary>
    Private Sub LoadConfigFromDoc()
        ' Connection to the system database
        Dim strServer As String = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "server", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.Server = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "user", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.Username = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "password", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.Password = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "dataBase", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.DbSystem = strServer


        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "passServer", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.ServerPassword = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "passUser", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.UsernamePassword = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "passPassword", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.PasswordPassword = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "passDataBase", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.DbPass = strServer


        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "estuderServer", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.ServerEstuder = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "estuderUser", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.UsernameEstuder = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "estuderPassword", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.PasswordEstuder = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "estuderDataBase", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.DbEstuder = strServer

        ' Appsettings
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "license", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.LicenseCode = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "projectCode", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.ProjectCode = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "projectName", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.ProjectName = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "licenseId", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.LicenseObjectId = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "licenseSerial", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.LicenseSerial = strServer


        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "consoftServer", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.DbConsoftServer = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "consoftUser", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.DbConsoftUser = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "consoftPassword", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.DbConsoftPassword = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/appSettings", "consoftDataBase", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.DbConsoftDataBase = strServer

        'license
        strServer = GetXMLConfigValue("procnasaCorporateConfig/licenseConnectionString", "server", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.LicenseServer = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/licenseConnectionString", "user", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.LicenseUsername = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/licenseConnectionString", "password", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.LicensePassword = strServer
        strServer = GetXMLConfigValue("procnasaCorporateConfig/licenseConnectionString", "licenseDataBase", String.Empty)
        strServer = GetAttribute2(strServer)
        Me.DbLicense = strServer

        ' The snapshots are taken last, after all properties are filled, because each
        ' connection-string property reads several of them.
        CONN_STRING_SIST = SystemConnectionString
        CONN_STRING_PASS = PassConnectionString
        CONN_STRING_BOOK = EstuderConnectionString
        CONN_STRING_CONSOFT = DbConsoftConnectionString
    End Sub

    ''' <summary>
    ''' Per-value encryption applied to every attribute written into the XML, both in LoadXMLSchema
    ''' and in SetValuesIntoXMLConfig.
    ''' </summary>
    Private Function GetAttribute(ByVal value As String) As String
        Return CLS_Encryption.Encrypt(value)
    End Function

    ''' <summary>
    ''' Swallows any exception from CLS_Encryption.Decrypt and returns an empty string, so one
    ''' unreadable value never aborts LoadConfigFromDoc.
    ''' </summary>
    Private Function GetAttribute2(ByVal value As String) As String
        Try
            Dim tm As String = CLS_Encryption.Decrypt(value)
            Return tm
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Credential form, used when the relevant username is not empty.
    ''' </summary>
    Private Shared Function DB_SistemaConnectionString(server As String, user As String, password As String, database As String)
        Return String.Format("server={0};UID={1};PWD={2};database={3}", server, user, password, database)
    End Function

    ''' <summary>
    ''' Windows-authentication form, used when the relevant username is empty.
    ''' </summary>
    Private Shared Function DB_SistemaConnectionString(server As String, database As String)
        Return String.Format("server={0};database={1};Integrated Security=true", server, database)
    End Function

    ''' <summary>
    ''' Checks the system, pass and estuder databases in that order and stops at the first failure;
    ''' Consoft and license are not tested here. It either returns True or throws, never False.
    ''' Every failure, including one raised inside VerifyDatabaseConnection, is caught, written to
    ''' the console and rethrown with the prefixed message.
    ''' </summary>
    Public Function VerifyConnectionToDatabases() As Boolean


        Try
            If Not VerifyDatabaseConnection(Me.SystemConnectionString) Then
                Throw New Exception("No se pudo conectar a la base de datos de sistema")
            End If
            If Not VerifyDatabaseConnection(Me.PassConnectionString) Then
                Throw New Exception("No se pudo conectar a la base de datos de pass")
            End If
            If Not VerifyDatabaseConnection(Me.EstuderConnectionString) Then
                Throw New Exception("No se pudo conectar a la base de datos de estuder")
            End If
            Return True

        Catch ex As Exception
            ' The caught exception is not kept as InnerException; only its message survives in the
            ' new one.
            Dim stringE = String.Format("Algo salio mal en la conexion {0}", ex.Message)
            Console.WriteLine(stringE)
            Throw New Exception(stringE)
        End Try
    End Function

    Public Function VerifyExistDbConsoft() As Boolean

        ' Uses a timeout value of 30 when the caller gives none.
        Return VerifyExistDbConsoft(30)

    End Function

    Public Function VerifyExistDbConsoft(TimeOut As Integer) As Boolean


        ' Tests only the Consoft connection string, passing the caller's timeout through. Nothing
        ' is caught here, so the result or any exception from VerifyDatabaseConnection reaches the
        ' caller unchanged.
        Return VerifyDatabaseConnection(Me.DbConsoftConnectionString, TimeOut)

    End Function


End Class
End Namespace
