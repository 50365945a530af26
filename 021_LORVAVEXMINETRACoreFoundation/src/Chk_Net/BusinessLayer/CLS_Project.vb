' Builds project database connection settings, creates and schema-checks the Ebook, Password
' (ABCP), Estuder and Minetra databases, stores projects, and backs up and restores project
' databases. A CLS_ProjectInfo is turned into a CLS_Config99 connection object, and that object
' feeds the schema checks and backups. Database creation and script checks go through the
' DataProject data-layer instance made in the constructor. Table-level work, drops, queries and
' backups go through the shared SqlHelper and SQLFunctions helpers and the [GLOBAL] connection
' settings. Projects are saved either as rows in tbl_Projects on the Minetra corporate database or
' in an encrypted local Projects.sys file, which SerializeProjects and DeserializeProjects share
' through ProjectsFile. Most methods catch any failure, write it to the console and throw a new
' Exception that nests the original message under a Spanish prefix; a few show a MessageBox and
' return a default instead.
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Components
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.EVRERA.Data.GeneralTables

Namespace Chk_Net.BusinessLayer
    Public Class CLS_Project

        ''' <summary>
        ''' Data-layer object made in the parameterless constructor and shared by the database
        ''' creation and verification methods. GetEntityObject, GetProjects and UpdateVersion create
        ''' their own fresh data-layer instance instead of using this one.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private DataProject As CHK_NET.DataLayer.CLS_Project

        Public Const SerializeFile As String = "Projects.sys"

        ''' <summary>
        ''' The projects file this instance reads and writes: SerializeFile in the working
        ''' directory, or in the folder given to the constructor.
        ''' </summary>
        Private ProjectsFile As String = SerializeFile

        ''' <summary>
        ''' The folder constructor chains here first, so DataProject is set whichever constructor is
        ''' used.
        ''' </summary>
        Public Sub New()
            DataProject = New CHK_NET.DataLayer.CLS_Project()
        End Sub

        ''' <summary>
        ''' Calls Me.New() first so DataProject exists, then combines the folder with the file name,
        ''' for example C:\Data plus Projects.sys gives C:\Data\Projects.sys. The folder is neither
        ''' checked nor created here. While it is missing, DeserializeProjects finds no file and
        ''' returns Nothing, and the write in SerializeProjects fails with an exception.
        ''' </summary>
        Public Sub New(ByVal ProjectPath As String)
            Me.New()
            ProjectsFile = IO.Path.Combine(ProjectPath, SerializeFile)
        End Sub

#Region "Local Methods"
#Region "Conection Methods"
        ''' <summary>
        ''' Copies every connection field of the project onto a new CLS_Config99 and returns it
        ''' without reading any stored settings; ReadAndGetConnectionStringsObject is the variant
        ''' that reads first. VerifyConnectionToProjectDatabases and the ProjectInfo overloads of
        ''' the schema checks all build their config through this method.
        ''' </summary>
        Public Function GetConnectionStringsObject(ByVal ProjectInfo As CLS_ProjectInfo) As CLS_Config99
            Dim ConnectionObjectIdentifier As String
            Dim CONFIG As CLS_Config99
            Try
                ' The config is keyed by the logged-in user's Login when [GLOBAL].gUsuario exists
                ' and its Login is not empty. In every other case, including no user at all, the
                ' fixed key CONNECTION_STRING_SETTING is used.
                ConnectionObjectIdentifier = "CONNECTION_STRING_SETTING"
                If [GLOBAL].gUsuario IsNot Nothing Then
                    If Not String.IsNullOrEmpty([GLOBAL].gUsuario.Login) Then ConnectionObjectIdentifier = [GLOBAL].gUsuario.Login
                End If
                CONFIG = New CLS_Config99(ConnectionObjectIdentifier)
                With CONFIG
                    .DbEstuder = ProjectInfo.EstuderDatabase
                    .DbPass = ProjectInfo.PasswordDatabase
                    .DbSystem = ProjectInfo.EbookDatabase
                    .ProjectCode = ProjectInfo.ProjectKey
                    .ProjectName = ProjectInfo.ConfigurationName
                    .Server = ProjectInfo.EbookServer
                    .Username = ProjectInfo.EbookUser
                    .Password = ProjectInfo.EbookPassword
                    .ServerPassword = ProjectInfo.PasswordServer
                    .UsernamePassword = ProjectInfo.PasswordUser
                    .PasswordPassword = ProjectInfo.PasswordPassword
                    .ServerEstuder = ProjectInfo.EstuderServer
                    .UsernameEstuder = ProjectInfo.EstuderUser
                    .PasswordEstuder = ProjectInfo.EstuderPassword
                    .LicenseCode = ProjectInfo.IdSerial
                    .ProjectCode = ProjectInfo.Id
                    .LicenseObjectId = ProjectInfo.LicenseObjectId
                    .LicenseSerial = ProjectInfo.LicenseSerial
                    ' The three CONN_STRING fields are copied from the object's own
                    ' connection-string properties only after all the fields above are assigned,
                    ' so they hold whatever those properties give for the values just set.
                    .CONN_STRING_BOOK = .SystemConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_SIST = .EstuderConnectionString
                End With
                Return CONFIG
            Catch ex As Exception
                ' The new exception carries only ex.Message under this method's prefix, so callers
                ' see the nested text but not the original exception object.
                Console.WriteLine(String.Format( _
                                    "Error al intentar obtener el objeto de configuracion de conexión a bases de datos para el proyecto." + vbNewLine + "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format( _
                                    "Error al intentar obtener el objeto de configuracion de conexión a bases de datos para el proyecto." + vbNewLine + "Detalle: {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Unlike GetConnectionStringsObject, this always uses the fixed CONNECTION_STRING_SETTING
        ''' key, whoever is logged in, and calls Read before the assignments.
        ''' </summary>
        Public Function ReadAndGetConnectionStringsObject(ByVal ProjectInfo As CLS_ProjectInfo) As CLS_Config99
            Dim CONFIG As CLS_Config99
            Try
                CONFIG = New CLS_Config99("CONNECTION_STRING_SETTING")
                ' Read runs first so that the ProjectInfo values assigned below replace any stored
                ' value for each field they cover. Fields this method does not assign keep what
                ' Read loaded.
                CONFIG.Read()
                With CONFIG
                    .DbEstuder = ProjectInfo.EstuderDatabase
                    .DbPass = ProjectInfo.PasswordDatabase
                    .DbSystem = ProjectInfo.EbookDatabase
                    .ProjectCode = ProjectInfo.ProjectKey
                    .ProjectName = ProjectInfo.ConfigurationName
                    .Server = ProjectInfo.EbookServer
                    .Username = ProjectInfo.EbookUser
                    .Password = ProjectInfo.EbookPassword
                    .ServerPassword = ProjectInfo.PasswordServer
                    .UsernamePassword = ProjectInfo.PasswordUser
                    .PasswordPassword = ProjectInfo.PasswordPassword
                    .ServerEstuder = ProjectInfo.EstuderServer
                    .UsernameEstuder = ProjectInfo.EstuderUser
                    .PasswordEstuder = ProjectInfo.EstuderPassword
                    .LicenseCode = ProjectInfo.IdSerial
                    .ProjectCode = ProjectInfo.Id
                    .LicenseObjectId = ProjectInfo.LicenseObjectId
                    .LicenseSerial = ProjectInfo.LicenseSerial
                    .CONN_STRING_BOOK = .SystemConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_SIST = .EstuderConnectionString
                End With
                Return CONFIG
            Catch ex As Exception
                Console.WriteLine(String.Format( _
                                    "Error al intentar leer y obtener el objeto de configuracion de conexión a bases de datos para el proyecto." + vbNewLine + "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format( _
                                    "Error al intentar leer y obtener el objeto de configuracion de conexión a bases de datos para el proyecto." + vbNewLine + "Detalle: {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the config with GetConnectionStringsObject, which uses the per-user key, and
        ''' returns what VerifyConnectionToDatabases reports. An exception from either step is
        ''' rethrown with this method's prefix.
        ''' </summary>
        Public Function VerifyConnectionToProjectDatabases(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Try
                Return GetConnectionStringsObject(ProjectInfo).VerifyConnectionToDatabases()
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar verificar la conexión a las bases de datos del proyecto." + vbNewLine + "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar verificar la conexión a las bases de datos del proyecto." + vbNewLine + "Detalle: {0}", ex.Message))
            End Try
        End Function
#End Region

#Region "Database creation"
        ''' <summary>
        ''' Always uses SQL authentication with the given user and password, even when UserName is
        ''' empty. Only CreatePassDatabase and the string overload of CreateDbMinetraDatabase switch
        ''' to Windows authentication.
        ''' </summary>
        Public Function CreateEbookDatabase(ByVal Server As String, _
                                            ByVal Database As String, _
                                            ByVal UserName As String, _
                                            ByVal Password As String) As Boolean
            Try
                DataProject.CreateProjectDatabase(Server, Database, UserName, Password, CHK_NET.DataLayer.ModGlobal.eBookCreateDatabaseScript)
                Return True
            Catch ex As Exception
                ' On any failure during creation, the named database is dropped before the error
                ' is rethrown, so the caller is not left with a partly scripted database.
                SqlHelper.DropDatabase(Server, UserName, Password, Database)
                Console.WriteLine(String.Format("Error al intentar crear la Base de Datos Ebook: " + _
                                                 vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar crear la Base de Datos Ebook: " + _
                                                  vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Same as the string overload, but takes server, database name and credentials from the
        ''' project's Ebook fields. It drops that same database if creation fails.
        ''' </summary>
        Public Function CreateEbookDatabase(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Try
                With ProjectInfo
                    DataProject.CreateProjectDatabase(.EbookServer, .EbookDatabase, .EbookUser, .EbookPassword, CHK_NET.DataLayer.ModGlobal.eBookCreateDatabaseScript)
                End With
                Return True
            Catch ex As Exception
                With ProjectInfo
                    SqlHelper.DropDatabase(.EbookServer, .EbookUser, .EbookPassword, .EbookDatabase)
                End With
                Console.WriteLine(String.Format("Error al intentar crear la Base de Datos Ebook: " + _
                                                 vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar crear la Base de Datos Ebook: " + _
                                                  vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Runs the Password (ABCP) creation script, choosing the authentication mode from
        ''' UserName.
        ''' </summary>
        Public Function CreatePassDatabase(ByVal Server As String, _
                                           ByVal Database As String, _
                                           ByVal UserName As String, _
                                           ByVal Password As String) As Boolean
            Try
                ' In VB a Nothing string compares equal to String.Empty, so both a Nothing and an
                ' empty UserName take the Windows-authentication branch and ignore Password.
                If UserName <> String.Empty Then
                    DataProject.CreateProjectDatabase(Server, Database, UserName, Password, CHK_NET.DataLayer.ModGlobal.PassCreateDatabaseScript)
                Else
                    DataProject.CreateProjectDatabaseWithWindowsAuth(Server, Database, CHK_NET.DataLayer.ModGlobal.PassCreateDatabaseScript)
                End If
                Return True
            Catch ex As Exception
                SqlHelper.DropDatabase(Server, UserName, Password, Database)
                Console.WriteLine(String.Format("Error al intentar crear la Base de Datos Password: " + _
                                             vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar crear la Base de Datos Password: " + _
                                            vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' This overload always uses SQL authentication with the project's Password user and
        ''' password. It never switches to Windows authentication, even when those fields are empty.
        ''' </summary>
        Public Function CreatePassDatabase(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Try
                With ProjectInfo
                    DataProject.CreateProjectDatabase(.PasswordServer, .PasswordDatabase, .PasswordUser, .PasswordPassword, CHK_NET.DataLayer.ModGlobal.PassCreateDatabaseScript)
                End With
                Return True
            Catch ex As Exception
                With ProjectInfo
                    SqlHelper.DropDatabase(.PasswordServer, .PasswordUser, .PasswordPassword, .PasswordDatabase)
                End With
                Console.WriteLine(String.Format("Error al intentar crear la Base de Datos Password: " + _
                                             vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar crear la Base de Datos Password: " + _
                                            vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Runs the Estuder creation script with SQL authentication and drops the database if any
        ''' step throws.
        ''' </summary>
        Public Function CreateEstuderDatabase(ByVal Server As String, _
                                            ByVal Database As String, _
                                            ByVal UserName As String, _
                                            ByVal Password As String) As Boolean
            Try
                DataProject.CreateProjectDatabase(Server, Database, UserName, Password, CHK_NET.DataLayer.ModGlobal.EstuderCreateDatabaseScript)
                Return True
            Catch ex As Exception
                SqlHelper.DropDatabase(Server, UserName, Password, Database)
                Console.WriteLine(String.Format("Error al intentar crear la Base de Datos Estuder: " + _
                                                 vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar crear la Base de Datos Estuder: " + _
                                                  vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Takes the Estuder server, database name and credentials from the project. The drop on
        ''' failure uses the same four values.
        ''' </summary>
        Public Function CreateEstuderDatabase(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Try
                With ProjectInfo
                    DataProject.CreateProjectDatabase(.EstuderServer, .EstuderDatabase, .EstuderUser, .EstuderPassword, CHK_NET.DataLayer.ModGlobal.EstuderCreateDatabaseScript)
                End With
                Return True
            Catch ex As Exception
                With ProjectInfo
                    SqlHelper.DropDatabase(.EstuderServer, .EstuderUser, .EstuderPassword, .EstuderDatabase)
                End With
                Console.WriteLine(String.Format("Error al intentar crear la Base de Datos Estuder: " + _
                                                 vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar crear la Base de Datos Estuder: " + _
                                                  vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' These four script checks pass the server, database and credentials straight to the data
        ''' layer and return its result. They have no catch, so errors reach the caller unchanged.
        ''' </summary>
        Public Function EbookDatabaseVerification(ByVal Server As String, ByVal Database As String, _
                                                  ByVal UserName As String, ByVal Password As String) As Boolean
            Return DataProject.EbookVerificationScript(Server, Database, UserName, Password)
        End Function
        Public Function EstuderDatabaseVerification(ByVal Server As String, ByVal Database As String, _
                                                    ByVal UserName As String, ByVal Password As String) As Boolean
            Return DataProject.EstuderVerificationScript(Server, Database, UserName, Password)
        End Function
        Public Function PassDatabaseVerification(ByVal Server As String, ByVal Database As String, _
                                                 ByVal UserName As String, ByVal Password As String) As Boolean
            Return DataProject.PassVerificationScript(Server, Database, UserName, Password)
        End Function
        Public Function FinaleBookVerificationStruct(ByVal Server As String, ByVal Database As String, _
                                                     ByVal UserName As String, ByVal Password As String) As Boolean
            Return DataProject.FinaleBookVerificationStruct(Server, Database, UserName, Password)
        End Function

        ''' <summary>
        ''' Connection-string forms of the same checks; the schema methods below call these with the
        ''' strings from a CLS_Config99.
        ''' </summary>
        Public Function EbookDatabaseVerification(ByVal ConnectionString As String) As Boolean
            Return DataProject.EbookVerificationScript(ConnectionString)
        End Function
        Public Function EstuderDatabaseVerification(ByVal ConnectionString As String) As Boolean
            Return DataProject.EstuderVerificationScript(ConnectionString)
        End Function
        Public Function PassDatabaseVerification(ByVal ConnectionString As String) As Boolean
            Return DataProject.PassVerificationScript(ConnectionString)
        End Function
        Public Function FinaleBookVerificationStruct(ByVal ConnectionString As String) As Boolean
            Return DataProject.FinaleBookVerificationStruct(ConnectionString)
        End Function

        ''' <summary>
        ''' Builds the config with GetConnectionStringsObject, so the per-user key rule applies,
        ''' then runs the config-based check.
        ''' </summary>
        Public Function VerifyEbookDatabaseSchema(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Return VerifyEbookDatabaseSchema(GetConnectionStringsObject(ProjectInfo))
        End Function

        ''' <summary>
        ''' Creates or checks tables first, then runs the Ebook verification script on the same
        ''' connection. Only an exception from either step makes this fail; the Boolean from the
        ''' script check does not change the True returned here.
        ''' </summary>
        Public Function VerifyEbookDatabaseSchema(ByVal gConfig As CLS_Config99) As Boolean
            Try
                ' The expected Ebook table layout comes from CLS_EBOOKSTRUCT as a DataSet, one
                ' DataTable per table.
                Dim dsTablesStructEbook As DataSet = eBook.CLS_EBOOKSTRUCT.getTableStruct()
                VerificarEstructuraBaseDeDatos(dsTablesStructEbook, gConfig.SystemConnectionString)
                EbookDatabaseVerification(gConfig.SystemConnectionString)
                Return True
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar verificar la estructura de la base de datos Ebook+: " + _
                                                 vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar verificar la estructura de la base de datos Ebook+: " + _
                                                  vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same pattern as the Ebook check, aimed at the Password (ABCP) database through
        ''' PassConnectionString.
        ''' </summary>
        Public Function VerifyPasswordsDatabaseSchema(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Return VerifyPasswordsDatabaseSchema(GetConnectionStringsObject(ProjectInfo))
        End Function

        ''' <summary>
        ''' Table layout from CLS_ABCPSTRUCT is applied first, then the Password verification script
        ''' runs on the same connection.
        ''' </summary>
        Public Function VerifyPasswordsDatabaseSchema(ByVal gConfig As CLS_Config99) As Boolean
            Try
                Dim dsTablesStructPassword As DataSet = ABCP.CLS_ABCPSTRUCT.getTableStruct()
                VerificarEstructuraBaseDeDatos(dsTablesStructPassword, gConfig.PassConnectionString)
                PassDatabaseVerification(gConfig.PassConnectionString)
                Return True
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar verificar la estructura de la base de datos Password: " + _
                                                 vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar verificar la estructura de la base de datos Password: " + _
                                                  vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same pattern again for the Estuder database.
        ''' </summary>
        Public Function VerifyEstuderDatabaseSchema(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Return VerifyEstuderDatabaseSchema(GetConnectionStringsObject(ProjectInfo))
        End Function

        ''' <summary>
        ''' Uses the Estuder table layout and EstuderConnectionString; the structure step runs
        ''' before the Estuder verification script.
        ''' </summary>
        Public Function VerifyEstuderDatabaseSchema(ByVal gConfig As CLS_Config99) As Boolean
            Try
                Dim dsTablesStructPassword As DataSet = Estuder.CLS_TableStruct.getTableStruct()
                VerificarEstructuraBaseDeDatos(dsTablesStructPassword, gConfig.EstuderConnectionString)
                EstuderDatabaseVerification(gConfig.EstuderConnectionString)
                Return True
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar verificar la estructura de la base de datos Estuder: " + _
                                                 vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar verificar la estructura de la base de datos Estuder: " + _
                                                  vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Walks each expected table. A table that does not exist on the connection is created from
        ''' its definition, and one that exists is passed to VerifyTableDefinition. A Nothing or
        ''' empty DataSet does no work and still returns True.
        ''' </summary>
        Private Function VerificarEstructuraBaseDeDatos(ByVal EstructuraTablas As DataSet, _
                                                        ByVal ConnString As String) As Boolean
            Try
                If Not EstructuraTablas Is Nothing Then
                    If EstructuraTablas.Tables.Count > 0 Then
                        ' Each table is cast to DatabaseSchemaDataTable by the For Each; a plain
                        ' DataTable in the set throws InvalidCastException, which the catch below
                        ' rewraps.
                        For Each tabla As DatabaseSchemaDataTable In EstructuraTablas.Tables
                            If Not SqlHelper.TableExists(tabla.TableName, ConnString) Then
                                SqlHelper.CreateTable(tabla, ConnString)
                            Else
                                SqlHelper.VerifyTableDefinition(tabla, ConnString)
                            End If
                        Next
                    End If
                End If
                Return True
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar verificar la estructura de la base de datos: " + _
                                                 vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar verificar la estructura de la base de datos: " + _
                                                  vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Never returns False. The first missing field throws with its own message, in the order
        ''' checked below. ClientId and IdSerial count as missing when they are 0. The Minetra
        ''' fields are not checked.
        ''' </summary>
        Public Function ConfigurationIsValid(ByVal ProjectInfo As CLS_ProjectInfo, _
                                             ByVal WindowsAuth As Boolean) As Boolean
            ' Checks run top to bottom: client, configuration name, then the Ebook, Estuder and
            ' ABCP groups, then the license and key fields.
            With ProjectInfo
                If .ClientId = 0 Then
                    Throw New Exception("El ProjectInfo no tiene asignado ningún cliente.")
                End If
                If String.IsNullOrEmpty(.ConfigurationName) Then
                    Throw New Exception("El ProjectInfo no posee un nombre de configuración de proyecto.")
                End If
                'Verificamos credenciales para Ebook+
                If String.IsNullOrEmpty(.EbookDatabase) Then
                    Throw New Exception("El ProjectInfo no posee un nombre de base de datos eBook+")
                End If
                If String.IsNullOrEmpty(.EbookServer) Then
                    Throw New Exception("El ProjectInfo no posee un servidor registrado para la base de datos eBook+.")
                End If
                ' When WindowsAuth is True, the password and user checks are skipped for all three
                ' databases, but each database name and server are still required.
                If Not WindowsAuth Then
                    If String.IsNullOrEmpty(.EbookPassword) Then
                        Throw New Exception("El ProjectInfo no posee un password registrado para la base de datos Ebook+.")
                    End If
                    If String.IsNullOrEmpty(.EbookUser) Then
                        Throw New Exception("El ProjectInfo no posee un usuario registrado para la base de datos Ebook+.")
                    End If
                End If
                'Verificamos credenciales para Estuder+.
                If String.IsNullOrEmpty(.EstuderDatabase) Then
                    Throw New Exception("El ProjectInfo no posee un nombre de base de datos Estuder+")
                End If
                If String.IsNullOrEmpty(.EstuderServer) Then
                    Throw New Exception("El ProjectInfo no posee un servidor registrado para la base de datos Estuder+.")
                End If
                If Not WindowsAuth Then
                    If String.IsNullOrEmpty(.EstuderPassword) Then
                        Throw New Exception("El ProjectInfo no posee un password registrado para la base de datos Estuder+.")
                    End If
                    If String.IsNullOrEmpty(.EstuderUser) Then
                        Throw New Exception("El ProjectInfo no posee un usuario registrado para la base de datos Estuder+.")
                    End If
                End If
                'Verificamos credenciales para ABCP.
                If String.IsNullOrEmpty(.PasswordDatabase) Then
                    Throw New Exception("El ProjectInfo no posee un nombre de base de datos ABCP")
                End If
                If String.IsNullOrEmpty(.PasswordServer) Then
                    Throw New Exception("El ProjectInfo no posee un servidor registrado para la base de datos ABCP.")
                End If
                If Not WindowsAuth Then
                    If String.IsNullOrEmpty(.PasswordPassword) Then
                        Throw New Exception("El ProjectInfo no posee un password registrado para la base de datos ABCP.")
                    End If
                    If String.IsNullOrEmpty(.PasswordUser) Then
                        Throw New Exception("El ProjectInfo no posee un usuario registrado para la base de datos ABCP.")
                    End If
                End If
                ' These last checks cover the executable version, serialization key, license
                ' object id, license serial and project key; they apply whatever WindowsAuth is.
                If String.IsNullOrEmpty(.Exe_Version) Then
                    Throw New Exception("El ProjectInfo no posee la versión del ejecutable con la cual se creo el proyecto.")
                End If
                If .IdSerial = 0 Then
                    Throw New Exception("El ProjectInfo no posee Llave de Serialización.")
                End If
                If String.IsNullOrEmpty(.LicenseObjectId) Then
                    Throw New Exception("El ProjectInfo no posee Identificador de Licencia de Objeto.")
                End If
                If String.IsNullOrEmpty(.LicenseSerial) Then
                    Throw New Exception("El ProjectInfo no posee número de Serie de Licencia.")
                End If
                If String.IsNullOrEmpty(.ProjectKey) Then
                    Throw New Exception("El ProjectInfo no posee Clave de Proyecto.")
                End If
            End With
            Return True
        End Function
#End Region

#Region "Create Db Minetra"
        ''' <summary>
        ''' Creates the Minetra database from the project's Minetra fields using SQL authentication,
        ''' and drops it if creation throws.
        ''' </summary>
        Public Function CreateDbMinetraDatabase(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Try
                With ProjectInfo
                    ' Unlike the other ProjectInfo creators, this returns the data layer's own
                    ' Boolean result instead of a fixed True.
                    Return DataProject.CreateProjectDatabase(.MinetraServer, .MinetraDatabase, .MinetraUser, .MinetraPassword, CHK_NET.DataLayer.ModGlobal.MinetraCreateDatabaseScript)
                End With
            Catch ex As Exception
                With ProjectInfo
                    SqlHelper.DropDatabase(.MinetraServer, .MinetraUser, .MinetraPassword, .MinetraDatabase)
                End With
                Console.WriteLine(String.Format("Error al intentar crear la Base de Datos de Caja para el proyecto: " + _
                                                 vbNewLine + "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar crear la Base de Datos de Caja para el proyecto: " + _
                                                  vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Chooses the authentication mode from UserName the same way CreatePassDatabase does. The
        ''' catch only drops and rethrows; it writes nothing to the console.
        ''' </summary>
        Public Function CreateDbMinetraDatabase(ByVal Server As String, _
                                                ByVal Database As String, _
                                                ByVal UserName As String, _
                                                ByVal Password As String) As Boolean
            Try
                ' A Nothing or empty UserName both compare equal to String.Empty here, so either
                ' one selects Windows authentication.
                If UserName <> String.Empty Then
                    DataProject.CreateProjectDatabase(Server, Database, UserName, Password, CHK_NET.DataLayer.ModGlobal.MinetraCreateDatabaseScript)
                Else
                    DataProject.CreateProjectDatabaseWithWindowsAuth(Server, Database, CHK_NET.DataLayer.ModGlobal.MinetraCreateDatabaseScript)
                End If
                Return True
            Catch ex As Exception
                SqlHelper.DropDatabase(Server, UserName, Password, Database)
                Throw New Exception(String.Format("Error al intentar crear la Base de Datos de Caja para el proyecto: " + _
                                            vbNewLine + "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function

#End Region

#Region "Save License"
        ''' <summary>
        ''' Copies client, license and project data into the local license record and saves it
        ''' through CLS_LocalLicense. Either argument being Nothing throws, and that throw is caught
        ''' and rewrapped, so the final message nests one text inside another.
        ''' </summary>
        Public Function SaveLicenseToLocalServer(ByVal ProjectInfo As CLS_ProjectInfo, _
                                                 ByVal LicenseInfo As CLS_LicenseInfo) As Boolean
            Try
                If Not LicenseInfo Is Nothing AndAlso Not ProjectInfo Is Nothing Then
                    Dim oData As New CLS_LocalLicense
                    With oData
                        ' Starts from the entity GetEntityObject returns, or a new one when that
                        ' is Nothing, and then sets each field below. Fields not listed keep their
                        ' loaded values.
                        Dim oEntity As CLS_LocalLicenseInfo = oData.GetEntityObject()
                        If oEntity Is Nothing Then
                            oEntity = New CLS_LocalLicenseInfo
                        End If
                        oEntity.ClientId = ProjectInfo.ClientId
                        oEntity.ClientType = LicenseInfo.ClientType
                        oEntity.ExpirationDate = LicenseInfo.ExpirationDate
                        oEntity.IsLibrary = LicenseInfo.IsLibrary
                        oEntity.LastVerification = LicenseInfo.VerificationDate
                        oEntity.LicenseCode = LicenseInfo.LicenseKey
                        oEntity.LicenseId = LicenseInfo.Id
                        oEntity.LicenseStatus = LicenseInfo.Status
                        oEntity.LicenseType = LicenseInfo.LicenseType
                        oEntity.MaxProjects = LicenseInfo.MaximumProjects
                        oEntity.MaxUsers = LicenseInfo.MaximumUsers
                        ' ProductVersion, ProjectId and ProjectName come from the project; every
                        ' other field comes from the license.
                        oEntity.ProductVersion = ProjectInfo.Exe_Version
                        oEntity.ProjectId = ProjectInfo.Id
                        oEntity.ProjectName = ProjectInfo.ConfigurationName
                        .Save(oEntity)
                    End With
                    Return True
                Else
                    Throw New Exception("No se ha podido salvar la licencia.")
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format( _
                                                  "Error al intentar salvar la licencia al servidor local." + vbNewLine + _
                                                  "Detalle -> {0}", ex.Message))
                Throw New Exception(String.Format( _
                                                  "Error al intentar salvar la licencia al servidor local." + vbNewLine + _
                                                  "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function
#End Region

#Region "Save Projects"
        ''' <summary>
        ''' Returns 0 on every call without using ProjectInfo; the catch can only show a MessageBox
        ''' and return 0 as well.
        ''' </summary>
        Public Function SaveProjectsWS(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            Try
                Return 0
            Catch ex As Exception
                MessageBox.Show(String.Format( _
                                "Error al intentar salvar el Proyecto." + vbNewLine + _
                                "Detalle -> {0}", ex.Message))
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Doubles every single quote so the value stays inside a quoted SQL literal, for example
        ''' O'Neil becomes O''Neil. Nothing stays Nothing, which AppendFormat then writes as empty
        ''' text.
        ''' </summary>
        Private Shared Function EscapeSqlText(ByVal Value As String) As String
            If Value Is Nothing Then Return Nothing
            Return Value.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Inserts one project row into tbl_Projects on the Minetra corporate connection and
        ''' returns the identity value of the new row. On any error it shows a MessageBox and
        ''' returns 0, the default for Integer.
        ''' </summary>
        Public Function SaveProjectsLocal(ByVal ProjectInfo As CLS_ProjectInfo, _
                                          ByVal License As String) As Integer
            Dim sbQuery As New StringBuilder()
            Try
                'Obtenemos el ultimo consecutivo
                Dim objId As Object
                sbQuery.Clear()
                ' ISNULL turns an empty table's MAX into 0, so the first project gets Consecutivo
                ' 1.
                sbQuery.AppendFormat("SELECT ISNULL(MAX(Consecutivo),0) FROM tbl_Projects ")
                objId = SqlHelper.ExecuteScalar(sbQuery.ToString(), [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
                Dim Consecutivo As Integer
                ' The DBNull branch keeps the count at 0 if the scalar ever comes back as DBNull.
                If Not IsDBNull(objId) Then
                    Consecutivo = CInt(objId)
                Else
                    Consecutivo = 0
                End If
                'Insertamos el Proyecto
                sbQuery.Clear()
                'Columnas
                sbQuery.Append("INSERT INTO tbl_Projects") '1
                ' The column list and the VALUES list below are matched by position only, so a
                ' column added here needs a value at the same place in the VALUES list.
                sbQuery.Append("("c) '2
                sbQuery.Append("ID_Project, RealID_Project,Project_Minetra, ")
                sbQuery.Append("ConfigName,Ebook_DBName,Ebook_DBPass,")
                sbQuery.Append("Ebook_sysServer,Ebook_User,Estuder_DBName,")
                sbQuery.Append("Estuder_DBPass,Estuder_sysServer,Estuder_User,")
                sbQuery.Append("Pass_DBName, Pass_DBPass, Pass_sysServer,")
                sbQuery.Append("Pass_User, MinetraDB,MinetraDBPass,")
                sbQuery.Append("MinetraDBServer,MinetraUser,License_Object_Id,")
                sbQuery.Append("License_Serial,Consecutivo,exe_Version) VALUES")
                sbQuery.AppendLine()
                With ProjectInfo
                    sbQuery.Append("("c) '3.1
                    ' The first value is the project's CreationDate formatted as yyyy-MM-dd.
                    sbQuery.AppendFormat("'{0}',", Format(.CreationDate, "yyyy-MM-dd")) '3.2
                    sbQuery.AppendFormat("'{0}',", .Id.ToString()) '3.4
                    ' Plain-text values are quoted after EscapeSqlText; the credential fields that
                    ' follow are encrypted with CLS_AES and written into the literal as Encrypt
                    ' returns them.
                    sbQuery.AppendFormat("'{0}',", EscapeSqlText(.ProjectKey))
                    sbQuery.AppendFormat("'{0}',", EscapeSqlText(.ConfigurationName)) '3.5
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.EbookDatabase)) '3.6
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.EbookPassword)) '3.7
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.EbookServer)) '3.8
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.EbookUser)) '3.9
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.EstuderDatabase)) '3.10
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.EstuderPassword)) '3.11
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.EstuderServer)) '3.12
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.EstuderUser)) '3.13
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.PasswordDatabase)) '3.14
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.PasswordPassword)) '3.15
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.PasswordServer)) '3.16
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.PasswordUser)) '3.17
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.MinetraDatabase)) '3.17.1
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.MinetraPassword)) '3.17.2
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.MinetraServer)) '3.17.3
                    sbQuery.AppendFormat("'{0}',", CLS_AES.Encrypt(.MinetraUser)) '3.17.4
                    sbQuery.AppendFormat("'{0}',", EscapeSqlText(.LicenseObjectId)) '3.18
                    sbQuery.AppendFormat("'{0}',", EscapeSqlText(.LicenseSerial)) '3.19
                    ' The new row takes the previous maximum plus one; for example, if the largest
                    ' Consecutivo is 7, this row gets 8.
                    sbQuery.AppendFormat("'{0}',", Consecutivo + 1)
                    sbQuery.AppendFormat("'{0}'", EscapeSqlText(.Exe_Version)) '3.20
                    ' Both statements run in one batch, so SCOPE_IDENTITY returns the identity
                    ' created by this INSERT in this scope, and ExecuteScalar reads that single
                    ' value.
                    sbQuery.Append(");SELECT SCOPE_IDENTITY()")
                End With
                ' Assigning to the function name sets the return value; if the conversion or the
                ' query throws, the catch leaves the default 0.
                SaveProjectsLocal = CInt(SqlHelper.ExecuteScalar(sbQuery.ToString(), [GLOBAL].CONFIG_CORP.DbMinetraConnectionString))
            Catch Ex As Exception
                MessageBox.Show(String.Format( _
                                "Error al intentar salvar el Proyecto." + vbNewLine + _
                                "Detalle -> {0}", Ex.Message))
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Builds a project from a tbl_Projects row and decrypts the server, database and
        ''' credential columns with CLS_AES. Id, key, name, date, license fields, version and
        ''' Consecutivo are read as stored.
        ''' </summary>
        Public Function GetEntityObjectDecrypt(ByVal row As DataRow) As CLS_ProjectInfo
            Dim ProjectInfo As New CLS_ProjectInfo()
            Try
                With ProjectInfo
                    ' Column values are assigned straight to typed properties and rely on VB
                    ' implicit conversion; a DBNull or a value that does not convert throws.
                    .Id = row("RealID_Project")
                    .ConfigurationName = row("ConfigName")
                    .ProjectKey = row("ID_Project")
                    .CreationDate = row("CreationDate")
                    ' Every CLS_AES-encrypted column is decrypted here; the column names must
                    ' match the ones SaveProjectsLocal writes.
                    .EbookDatabase = CLS_AES.Decrypt(row("Ebook_DBName"))
                    .EbookPassword = CLS_AES.Decrypt(row("Ebook_DBPass"))
                    .EbookServer = CLS_AES.Decrypt(row("Ebook_sysServer"))
                    .EbookUser = CLS_AES.Decrypt(row("Ebook_User"))
                    .PasswordDatabase = CLS_AES.Decrypt(row("Pass_DBName"))
                    .PasswordPassword = CLS_AES.Decrypt(row("Pass_DBPass"))
                    .PasswordServer = CLS_AES.Decrypt(row("Pass_sysServer"))
                    .PasswordUser = CLS_AES.Decrypt(row("Pass_User"))
                    .EstuderDatabase = CLS_AES.Decrypt(row("Estuder_DBName"))
                    .EstuderPassword = CLS_AES.Decrypt(row("Estuder_DBPass"))
                    .EstuderServer = CLS_AES.Decrypt(row("Estuder_sysServer"))
                    .EstuderUser = CLS_AES.Decrypt(row("Estuder_User"))
                    .MinetraDatabase = CLS_AES.Decrypt(row("MinetraDB"))
                    .MinetraPassword = CLS_AES.Decrypt(row("MinetraDBPass"))
                    .MinetraServer = CLS_AES.Decrypt(row("MinetraDBServer"))
                    .MinetraUser = CLS_AES.Decrypt(row("MinetraUser"))
                    ' License_Serial, License_Object_Id, exe_version and Consecutivo were stored
                    ' unencrypted, so they are read directly.
                    .LicenseSerial = row("License_Serial")
                    .LicenseObjectId = row("License_Object_Id")
                    .Exe_Version = row("exe_version")
                    .Consecutivo = row("Consecutivo")
                End With
                Return ProjectInfo
            Catch ex As Exception
                ' Any failure, such as a missing column, becomes this one fixed message, and the
                ' original error text is not included.
                Throw New Exception("No se han podido extraer los datos del proyecto.")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Delegates to a fresh data-layer instance. On error it shows a MessageBox and returns
        ''' Nothing instead of throwing.
        ''' </summary>
        Public Function GetEntityObject(ByVal row As DataRow) As CLS_ProjectInfo
            Try
                Return New CHK_NET.DataLayer.CLS_Project().GetEntityObject(row)
            Catch ex As Exception
                MessageBox.Show(String.Format( _
                                "Error al intentar salvar el Proyecto." + vbNewLine + _
                                "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Selects every tbl_Projects row whose License_Serial equals the given key. It returns
        ''' Nothing when the query gives no table or no rows, so callers test for Nothing rather
        ''' than for an empty table.
        ''' </summary>
        Public Function GetProjectsTable(ByVal SerialKey As String) As DataTable
            Try
                Dim sbQuery As New StringBuilder()
                ' The serial is passed through EscapeSqlText so a quote in it stays inside the
                ' string literal.
                sbQuery.AppendFormat("SELECT * FROM tbl_Projects WHERE {0} = '{1}'", "License_Serial", EscapeSqlText(SerialKey))
                Dim tbl As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString, [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
                If Not tbl Is Nothing Then
                    If tbl.Rows.Count > 0 Then
                        ' Setting RealID_Project as the primary key lets callers use Rows.Find by
                        ' project id; the key is set only when the column exists.
                        If tbl.Columns.Contains("RealID_Project") Then
                            tbl.PrimaryKey = New DataColumn() {tbl.Columns("RealID_Project")}
                        End If
                        Return tbl
                    End If
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(Format( _
                                    "No fue posible obtener la tabla de proyectos para la Clave de Serie {0}" + vbNewLine + _
                                    "Detalle: {1}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Delegates to a fresh data-layer instance. On error it shows a MessageBox and returns
        ''' Nothing.
        ''' </summary>
        Public Function GetProjects(ByVal Seriakey As String) As List(Of CLS_ProjectInfo)
            Try
                Return New CHK_NET.DataLayer.CLS_Project().GetProjects(Seriakey)
            Catch ex As Exception
                MessageBox.Show(String.Format( _
                                "Error al intentar salvar el Proyecto." + vbNewLine + _
                                "Detalle -> {0}", ex.Message))
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' No catch here, so any data-layer exception reaches the caller unchanged.
        ''' </summary>
        Public Function UpdateVersion(ByVal ProjectId As Integer, ByVal Version As String) As Integer
            Return New CHK_NET.DataLayer.CLS_Project().UpdateVersion(ProjectId, Version)
        End Function

        ''' <summary>
        ''' Writes the projects to ProjectsFile with two layers of encryption. Each field is
        ''' encrypted with CLS_Encryption.Encrypt, and the whole XML of the DataSet is then
        ''' encrypted with AES256_Encrypt. A Nothing or empty list writes nothing, leaves any
        ''' existing file untouched and still returns True.
        ''' </summary>
        Public Function SerializeProjects(ByVal Projects As List(Of CLS_ProjectInfo)) As Boolean
            Try
                Dim row As DataRow
                Dim Projectinfo As CLS_ProjectInfo

                If Not Projects Is Nothing Then
                    If Projects.Count > 0 Then
                        Using table As New DataTable("Projects")
                            'Create Columns
                            With table
                                ' These column names are the contract with DeserializeProjects,
                                ' which reads each one by name. Minetra fields, Exe_Version,
                                ' Consecutivo and CreationDate are not written.
                                .Columns.Add("RealID_Project", GetType(String))
                                .Columns.Add("ID_Project", GetType(String))
                                .Columns.Add("ConfigName", GetType(String))
                                .Columns.Add("Ebook_DBName", GetType(String))
                                .Columns.Add("Ebook_DBPass", GetType(String))
                                .Columns.Add("Ebook_sysServer", GetType(String))
                                .Columns.Add("Ebook_User", GetType(String))
                                .Columns.Add("Estuder_DBName", GetType(String))
                                .Columns.Add("Estuder_DBPass", GetType(String))
                                .Columns.Add("Estuder_sysServer", GetType(String))
                                .Columns.Add("Estuder_User", GetType(String))
                                .Columns.Add("Pass_DBName", GetType(String))
                                .Columns.Add("Pass_DBPass", GetType(String))
                                .Columns.Add("Pass_sysServer", GetType(String))
                                .Columns.Add("Pass_User", GetType(String))
                                .Columns.Add("License_Object_Id", GetType(String))
                                .Columns.Add("License_Serial", GetType(String))
                            End With


                            For Each Projectinfo In Projects
                                row = table.NewRow()
                                With row
                                    ' Every value, including the numeric Id, is encrypted one by
                                    ' one before it goes into the row.
                                    .Item("RealID_Project") = CLS_Encryption.Encrypt(Projectinfo.Id)
                                    .Item("ID_Project") = CLS_Encryption.Encrypt(Projectinfo.ProjectKey)
                                    .Item("ConfigName") = CLS_Encryption.Encrypt(Projectinfo.ConfigurationName)
                                    .Item("Ebook_DBName") = CLS_Encryption.Encrypt(Projectinfo.EbookDatabase)
                                    .Item("Ebook_DBPass") = CLS_Encryption.Encrypt(Projectinfo.EbookPassword)
                                    .Item("Ebook_sysServer") = CLS_Encryption.Encrypt(Projectinfo.EbookServer)
                                    .Item("Ebook_User") = CLS_Encryption.Encrypt(Projectinfo.EbookUser)
                                    .Item("Estuder_DBName") = CLS_Encryption.Encrypt(Projectinfo.EstuderDatabase)
                                    .Item("Estuder_DBPass") = CLS_Encryption.Encrypt(Projectinfo.EstuderPassword)
                                    .Item("Estuder_sysServer") = CLS_Encryption.Encrypt(Projectinfo.EstuderServer)
                                    .Item("Estuder_User") = CLS_Encryption.Encrypt(Projectinfo.EstuderUser)
                                    .Item("Pass_DBName") = CLS_Encryption.Encrypt(Projectinfo.PasswordDatabase)
                                    .Item("Pass_DBPass") = CLS_Encryption.Encrypt(Projectinfo.PasswordPassword)
                                    .Item("Pass_sysServer") = CLS_Encryption.Encrypt(Projectinfo.PasswordServer)
                                    .Item("Pass_User") = CLS_Encryption.Encrypt(Projectinfo.PasswordUser)
                                    .Item("License_Object_Id") = CLS_Encryption.Encrypt(Projectinfo.LicenseObjectId)
                                    .Item("License_Serial") = CLS_Encryption.Encrypt(Projectinfo.LicenseSerial)
                                End With
                                table.Rows.Add(row)
                            Next
                            ' The DataSet and table are both named Projects; GetXml gives the XML
                            ' text, which is encrypted as a whole and then overwrites the file.
                            Using Sys As New DataSet("Projects")
                                With Sys
                                    .Tables.Add(table)
                                    Dim Content As String = .GetXml()
                                    Content = CLS_Encryption.AES256_Encrypt(Content)
                                    IO.File.WriteAllText(ProjectsFile, Content)
                                End With
                            End Using
                        End Using
                    End If
                End If
                Return True
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar Seralizar los proyectos." + vbNewLine + _
                                                "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar Seralizar los proyectos." + vbNewLine + _
                                                "Detalle: {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Reverses SerializeProjects: decrypts the whole file, reads it as DataSet XML, then
        ''' decrypts each field. Any failure is rewrapped with the DESERIALIZAR message.
        ''' </summary>
        Public Function DeserializeProjects() As List(Of CLS_ProjectInfo)
            Dim row As DataRow
            Dim Projectinfo As CLS_ProjectInfo

            Try
                ' Without a folder given to the constructor, Projects.sys is resolved against the
                ' current working directory. A missing file, or one whose first table has no rows,
                ' leaves the result as Nothing.
                If IO.File.Exists(ProjectsFile) Then
                    Dim Content As String = IO.File.ReadAllText(ProjectsFile)
                    ' File content that is not Base64 is taken as plain XML. The encrypted form is
                    ' written back to the file, and the plain content read here is parsed as it
                    ' is.
                    If Not Funciones.IsBase64String(Content) Then
                        Dim data As String = CLS_Encryption.AES256_Encrypt(Content)
                        IO.File.WriteAllText(ProjectsFile, data)
                    Else
                        ' Base64 content is decrypted once here, so only the plain XML reaches the
                        ' StringReader.
                        Content = CLS_Encryption.AES256_Decrypt(Content)
                    End If
                    Dim Lector As New StringReader(Content)
                    'just read it
                    Using ds As New DataSet("Projects")
                        ' ReadXml builds the tables from the XML, so a file with no project rows
                        ' gives a table with zero rows and the result stays Nothing.
                        ds.ReadXml(Lector)

                        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso _
                           ds.Tables(0).Rows.Count > 0 Then

                            DeserializeProjects = New List(Of CLS_ProjectInfo)
                            ' Only the first table of the file is read, and rows are mapped by
                            ' column name. The names must match the ones SerializeProjects writes.
                            ' The Minetra fields, Exe_Version and Consecutivo are never in this
                            ' file, so they stay at their defaults after a round trip.
                            For Each row In ds.Tables(0).Rows
                                Projectinfo = New CLS_ProjectInfo
                                ' Only RealID_Project is checked for DBNull; the other columns are
                                ' turned to text and trimmed before CLS_Encryption.Decrypt, and Id
                                ' keeps its default when the column is null.
                                If Not IsDBNull(row("RealID_Project")) Then
                                    Projectinfo.Id = CLS_Encryption.Decrypt(row("RealID_Project"))
                                End If
                                Projectinfo.ProjectKey = CLS_Encryption.Decrypt(row("ID_Project").ToString.Trim)
                                Projectinfo.ConfigurationName = CLS_Encryption.Decrypt(row("ConfigName").ToString.Trim)
                                Projectinfo.EbookDatabase = CLS_Encryption.Decrypt(row("Ebook_DBName").ToString.Trim)
                                Projectinfo.EbookPassword = CLS_Encryption.Decrypt(row("Ebook_DBPass").ToString.Trim)
                                Projectinfo.EbookServer = CLS_Encryption.Decrypt(row("Ebook_sysServer").ToString.Trim)
                                Projectinfo.EbookUser = CLS_Encryption.Decrypt(row("Ebook_User").ToString.Trim)
                                Projectinfo.EstuderDatabase = CLS_Encryption.Decrypt(row("Estuder_DBName").ToString.Trim)
                                Projectinfo.EstuderPassword = CLS_Encryption.Decrypt(row("Estuder_DBPass").ToString.Trim)
                                Projectinfo.EstuderServer = CLS_Encryption.Decrypt(row("Estuder_sysServer").ToString.Trim)
                                Projectinfo.EstuderUser = CLS_Encryption.Decrypt(row("Estuder_User").ToString.Trim)
                                Projectinfo.PasswordDatabase = CLS_Encryption.Decrypt(row("Pass_DBName").ToString.Trim)
                                Projectinfo.PasswordPassword = CLS_Encryption.Decrypt(row("Pass_DBPass").ToString.Trim)
                                Projectinfo.PasswordServer = CLS_Encryption.Decrypt(row("Pass_sysServer").ToString.Trim)
                                Projectinfo.PasswordUser = CLS_Encryption.Decrypt(row("Pass_User").ToString.Trim)
                                Projectinfo.LicenseObjectId = CLS_Encryption.Decrypt(row("License_Object_Id").ToString.Trim)
                                Projectinfo.LicenseSerial = CLS_Encryption.Decrypt(row("License_Serial").ToString.Trim)
                                DeserializeProjects.Add(Projectinfo)
                            Next
                        End If
                    End Using
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format( _
                                 "Error al intentar DESERIALIZAR el objeto. {0}", _
                                 ex.Message))
                Throw New Exception(String.Format( _
                                 "Error al intentar DESERIALIZAR el objeto. {0}", _
                                 ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Reads the whole file with DeserializeProjects and returns the first project whose Id
        ''' equals ProjectId, or Nothing when the file is missing, empty or has no match. Read
        ''' errors propagate as thrown by DeserializeProjects.
        ''' </summary>
        Public Function GetProjectFromSys(ByVal ProjectId As Integer) As CLS_ProjectInfo
            Dim objProject As CLS_ProjectInfo = Nothing
            Dim ProjectList As List(Of CLS_ProjectInfo) = DeserializeProjects()
            If Not ProjectList Is Nothing Then
                If ProjectList.Count > 0 Then
                    For Each oProject As CLS_ProjectInfo In ProjectList
                        ' The loop stops at the first match, so if two entries share an Id the
                        ' earlier one in the file wins.
                        If oProject.Id = ProjectId Then
                            objProject = oProject
                            Exit For
                        End If
                    Next
                End If
            End If
            Return objProject
        End Function
#End Region
#Region "Backup & Restore"

        ''' <summary>
        ''' Tests a connection to the Ebook, Password and Estuder databases in that order, all with
        ''' the same server and credentials. The first one that fails throws, which is then
        ''' rewrapped, so this returns True or throws and never returns False.
        ''' </summary>
        Public Function BackupCanBeDone(ByVal Server As String, ByVal User As String, _
                    ByVal Password As String, ByVal EbookDatabase As String, _
                    ByVal PasswordDatabase As String, ByVal EstuderDatabase As String) As Boolean


            Try
                If Not SqlHelper.VerifyDatabaseConnection(Server, User, Password, EbookDatabase) Then
                    Throw New Exception("No es posible establecer la conexión con la base de datos " + _
                                        "eBook+ para realizar el respaldo.")
                End If

                If Not SqlHelper.VerifyDatabaseConnection(Server, User, Password, PasswordDatabase) Then
                    Throw New Exception("No es posible establecer la conexión con la base de datos ABCP" + _
                                        "para realizar el respaldo.")
                End If

                If Not SqlHelper.VerifyDatabaseConnection(Server, User, Password, EstuderDatabase) Then
                    Throw New Exception("No es posible establecer la conexión con la base de datos Estuder+ " + _
                                        "para realizar el respaldo.")
                End If

                Return True
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar verificar la posibilidad de Backup " + vbNewLine + _
                                                  "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar verificar la posibilidad de Backup " + vbNewLine + _
                                                  "Detalle: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Passes the server, credentials and database to CLS_SQL.MachineIsDatabaseServer and
        ''' returns its answer unchanged.
        ''' </summary>
        Public Function DatabaseServerIsThisComputer(ByVal Server As String, ByVal User As String, _
                                                  ByVal Password As String, _
                                                  ByVal Database As String) As Boolean
            Return Common.BusinessLayer.CLS_SQL.MachineIsDatabaseServer(Server, User, Password, Database)
        End Function

        ''' <summary>
        ''' Unpacks the config and forwards to the string overload. A Nothing config throws, and
        ''' that throw is rewrapped by the catch below.
        ''' </summary>
        Public Overloads Function BackupProject(ByVal CONFIG As CLS_Config99) As Boolean
            Try
                If CONFIG Is Nothing = False Then
                    With CONFIG
                        ' Server, Username and Password serve all three databases; the separate
                        ' Password and Estuder server and user fields of the config are not used
                        ' for the backup.
                        Return BackupProject(.Server, .Username, .Password, .DbSystem, _
                                             .DbPass, .DbEstuder)
                    End With
                Else
                    Throw New Exception("La variable 'CONFIG' de conexión es nula. Imposible continuar.")
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar realizar el Backup para el proyecto." + vbNewLine + _
                                       "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar realizar el Backup para el proyecto." + vbNewLine + _
                                       "Detalle: {0}", ex.Message))
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' After the connection checks pass, the backup directory is read from the Estuder
        ''' database's client configuration. One backup is written per database and the result is
        ''' logged to the bitacora. A missing directory setting throws.
        ''' </summary>
        Public Overloads Function BackupProject(ByVal Server As String, ByVal User As String, _
                                                ByVal Password As String, _
                                                ByVal eBookDatabase As String, _
                                                ByVal PassDatabase As String, _
                                                ByVal EstuderDatabase As String) As Boolean
            Try
                If BackupCanBeDone(Server, User, Password, eBookDatabase, PassDatabase, EstuderDatabase) Then
                    ' The backup directory comes from the client configuration stored in the
                    ' Estuder database, reached with the same server and credentials as the other
                    ' two.
                    Dim CLSCOM As New CLS_ClientConfiguration With {.ConnectionString = SqlHelper.BuildSQLConnectionString(Server, User, Password, EstuderDatabase)}
                    Dim BackupCorpDirectory As String = CLSCOM.GetConfig().BackupDirectory

                    If Not String.IsNullOrEmpty(BackupCorpDirectory) Then
                        ' The directory is created when missing, so a configured path that does
                        ' not yet exist does not stop the backup.
                        If Not Directory.Exists(BackupCorpDirectory) Then
                            Directory.CreateDirectory(BackupCorpDirectory)
                        End If
                        ' Each backup file name is the database name, an underscore and the
                        ' current time in yyyy-MM-dd HH-mm format. Two backups of the same
                        ' database in the same minute get the same name.
                        Dim EbookFile As String = String.Format("{0}_{1}", eBookDatabase, Format(Now, "yyyy-MM-dd HH-mm"))
                        Dim PassFile As String = String.Format("{0}_{1}", PassDatabase, Format(Now, "yyyy-MM-dd HH-mm"))
                        Dim EstuderFile As String = String.Format("{0}_{1}", EstuderDatabase, Format(Now, "yyyy-MM-dd HH-mm"))
                        Dim EbookPath As String = String.Format("{0}{1}", Funciones.mod_path_(BackupCorpDirectory), EbookFile)
                        Dim PassPath As String = String.Format("{0}{1}", Funciones.mod_path_(BackupCorpDirectory), PassFile)
                        Dim EstuderPath As String = String.Format("{0}{1}", Funciones.mod_path_(BackupCorpDirectory), EstuderFile)
                        ' Backups run one after another in this order; if a later one throws, the
                        ' files already written stay in the directory.
                        SQLFunctions.BackupDatabase(EbookPath, Server, User, Password, eBookDatabase)
                        SQLFunctions.BackupDatabase(PassPath, Server, User, Password, PassDatabase)
                        SQLFunctions.BackupDatabase(EstuderPath, Server, User, Password, EstuderDatabase)
                        ' Without a logged-in user the user with initials SUPER is loaded into
                        ' [GLOBAL].gUsuario, and it stays there for later callers. The log entry
                        ' needs its ID.
                        If [GLOBAL].gUsuario Is Nothing Then
                            [GLOBAL].gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByIniciales_("SUPER")
                        End If
                        ' The log message lists only the three file names, not their full paths.
                        Dim obj As New CLS_Bitacora
                        obj.PushBitacora([GLOBAL].gUsuario.ID, Estuder.EntityObjects.CLS_BitacoraInfo.eType.BackupCreated, String.Format( _
                                            "El backup fué creado con éxito en los ficheros:" + vbNewLine + _
                                            "> {0}" + vbNewLine + _
                                            "> {1}" + vbNewLine + _
                                            "> {2}", EbookFile, PassFile, EstuderFile))
                        Return True
                    Else
                        ' A blank BackupDirectory throws before any directory or file is touched.
                        Throw New Exception("No se ha especificado un Directorio en el sistema para el backup.")
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar realizar el Backup para el proyecto." + vbNewLine + _
                                                  "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar realizar el Backup para el proyecto." + vbNewLine + _
                                                  "Detalle: {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns True for any input without checking anything; the catch cannot be reached by
        ''' this body.
        ''' </summary>
        Public Function RestoreCanBeDone(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String) As Boolean
            Try
                Return True
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar verificar la posibilidad de Backup " + vbNewLine + _
                                                  "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar verificar la posibilidad de Backup " + vbNewLine + _
                                                  "Detalle: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Reads the backup's file list first and restores only when it has at least one row. With
        ''' no rows it does nothing, and the function returns False on every path, including a
        ''' successful restore, because it has no Return.
        ''' </summary>
        Public Function RestoreBDD_SQL(ByVal nombreBase As String, ByVal archivoBAK As String, ByVal directRestauro As String) As Boolean

            Try
                ' The table from InfoBackUpToRestore is handed to RestoreDatabase together with
                ' the target name and restore folder.
                Dim dtBase As DataTable = InfoBackUpToRestore(archivoBAK)
                If Not dtBase Is Nothing Then
                    If dtBase.Rows.Count > 0 Then
                        SQLFunctions.RestoreDatabase(nombreBase, archivoBAK, directRestauro, dtBase)
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar restaurar el Backup" + vbNewLine + _
                                   "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar restaurar el Backup" + vbNewLine + _
                                   "Detalle: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Thin wrapper over SQLFunctions.InfoBackUpToRestore for the given backup file; errors are
        ''' rewrapped with the restore message.
        ''' </summary>
        Public Function InfoBackUpToRestore(ByVal archivoBAK As String) As DataTable
            Try
                Return LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL. _
                                        SQLFunctions.InfoBackUpToRestore(archivoBAK)
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al intentar restaurar el Backup" + vbNewLine + _
                                   "Detalle: {0}", ex.Message))
                Throw New Exception(String.Format("Error al intentar restaurar el Backup" + vbNewLine + _
                                   "Detalle: {0}", ex.Message))
            End Try
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
