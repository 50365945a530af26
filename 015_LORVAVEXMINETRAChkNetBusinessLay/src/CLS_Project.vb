' Runs the project setup workflows: checking an existing project's databases, creating a new
' project's databases, creating a project, and copying one project into another. Each workflow
' calls a business-layer CLS_Project and other business classes in a fixed order. Between calls it
' writes a message and a running value into one shared progress row and calls Application.DoEvents
' so the interface can repaint. Verification can resume through Step, and ImportLibrary records a
' result for each database in ImportLibraryProgressTable. Early steps set the shared
' [GLOBAL].CONFIG and [GLOBAL].gUsuario that later steps depend on.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess.EntityObjects
Imports System.IO.Pipes
Imports System.Windows.Forms

Public Class CLS_Project
    ''' <summary>
    ''' Builds the single progress row that every later workflow updates in place, with a range of 0
    ''' to 11, then prepares the three rows that ImportLibrary reports into.
    ''' </summary>
    Public Sub New()
        If ProgressTable Is Nothing Then ProgressTable = New ProgressTableDataTable
        ProgressRow = ProgressTable.NewProgressTableRow
        ProgressRow.Maximum = 11
        ProgressRow.Minimum = 0
        ProgressRow.Value = 0
        ProgressRow.Message = String.Empty
        ProgressTable.Rows.Add(ProgressRow)

        InitializeImportLibraryProgressTable()
    End Sub


    Public Property ProgressTable As ProgressTableDataTable

    Public Property ProgressRow As ProgressTableRow

    Public Property ImportLibraryProgressTable As StepProgressTableDataTable

    ''' <summary>
    ''' Starts at 1 so the first verification call runs every block; only AventarDeTranscurre and
    ''' the reset in VerifyProjectDatabases change it.
    ''' </summary>
    Private _Step As Integer = 1

    Public Property [Step]() As Integer
        Get
            Return _Step
        End Get
        Set(ByVal value As Integer)
            _Step = value
        End Set
    End Property

    ''' <summary>
    ''' Optional; when it is left Nothing, verification reports progress only through ProgressRow
    ''' and nothing is sent over a pipe.
    ''' </summary>
    Public Property namedPipeClientStream As NamedPipeClientStream

    ''' <summary>
    ''' Rejects a missing project or one whose Id is zero or negative before any connection work,
    ''' then builds the connection configuration through the business layer and hands it to the
    ''' overload. The start message is already on the progress row when that rejection is thrown.
    ''' </summary>
    Public Function VerifyProjectDatabases(ByVal Project As CLS_ProjectInfo) As Boolean
        ReportarAvanceBarraProgreso("Inicio de verificación de proyecto")

        If (Project Is Nothing) OrElse (Project.Id <= 0) Then Throw New Exception("El proyecto no ha sido cargado")

        ReportarAvanceBarraProgreso("Proyecto ")
        Application.DoEvents()

        ' This call does not touch Step, so a call retried after a failure still resumes inside
        ' the overload.
        Dim ConfigObj As PROCNASA.BusinessLayer.CLS_Config99 = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(Project)
        Return VerifyProjectDatabases(ConfigObj)
    End Function

    Public Function VerifyProjectDatabases(ByVal ConnectionObject As PROCNASA.BusinessLayer.CLS_Config99) As Boolean
        Dim steps As Integer = 14
        ' Step makes this method resumable. A block runs only while Step is at or below its
        ' number, and AventarDeTranscurre raises Step after each block finishes. A call that
        ' throws leaves Step at the step that failed, so the next call continues from that step
        ' (a throw in step 7 leaves Step at 7). After all 14 steps Step is 15, and it is reset
        ' here to 1 so that a later call runs everything again.
        If [Step] > steps Then [Step] = 1

        ' paso is the number of the block being considered and rises after every block, whether or
        ' not that block ran. With Step at 7, the tests for blocks 1 to 6 are false and block 7 is
        ' the first to run.
        Dim paso As Integer = 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Inicio de verificación de estructura de configuraciones de proyecto")

            AventarDeTranscurre()
        End If

        paso += 1

        ' Created outside the blocks because blocks 5, 6, 7, 10 and 12 all use it, and any of them
        ' may be the first block that runs on a resumed call.
        Dim BL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Verificación de existencia de base de datos")
            Application.DoEvents()
            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Verificación de conexión a base de datos")

            ' A failed connection check throws before AventarDeTranscurre, so Step stays at 3 and
            ' the next call tries the connection again.
            If Not ConnectionObject.VerifyConnectionToDatabases Then Throw New Exception("No es posible conectarse a las bases de datos del proyecto")

            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Restaurando proyecto")

            ' Later blocks rely on this assignment; the backup in block 5 passes [GLOBAL].CONFIG
            ' directly. A call that resumes past this block depends on the value the earlier call
            ' stored.
            [GLOBAL].CONFIG = ConnectionObject

            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ' Any failure while reading the client configuration or requesting the backup is
            ' swallowed. Step still advances, so the backup never blocks verification and is not
            ' retried on the next call.
            Try
                ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Solicitando respaldo en la nube")
                Application.DoEvents()
                Dim objConfiguracionEstuder As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()

                ' A backup is requested only when a configuration was returned and its
                ' BackupNotification flag is set.
                If objConfiguracionEstuder IsNot Nothing AndAlso objConfiguracionEstuder.BackupNotification Then
                    BL.BackupProject([GLOBAL].CONFIG)
                End If
            Catch
            End Try

            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Solicitando traslado de libros a ebookdoc")
            ' Runs on the connection object passed in, not on [GLOBAL].CONFIG, although block 4
            ' made the two the same object.
            BL.VerifyEbookDatabaseSchema(ConnectionObject)
            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Actualizando informacion del proyecto")
            BL.VerifyEstuderDatabaseSchema(ConnectionObject)
            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Verificando Ciclo de firmas")
            Dim CicloFirmasBal As New CLS_CicloDeFirmasBAL
            CicloFirmasBal.VerificaPermisivoCicloFirmas()
            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Verificando permisos de eBookCreator")
            Dim bal As New CLS_IntegratorConfig_BAL
            bal.VerifyIntegratorPermits()
            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Verificando estructura de usuarios y contraseñas de base de datos")

            BL.VerifyPasswordsDatabaseSchema(ConnectionObject)
            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Actualizando estructura de los libros")

            ' A user that is already loaded is kept. Otherwise the user is looked up by
            ' [GLOBAL].UserName before book verification runs.
            If ([GLOBAL].gUsuario Is Nothing) Then [GLOBAL].gUsuario = CLS_USUARIO.GetUsuaurioByLogin_([GLOBAL].UserName)

            ' Gets the same ProgressTable, so the book verifier reports into the table this class
            ' updates.
            Dim VerifyBookStruct As New CLS_InternalBook_StructVerification With {.ProgressTable = Me.ProgressTable}
            VerifyBookStruct.ExecuteBookVerification()

            Dim cls = New CLS_CicloDocDevueltoBAL

            cls.VerifyDefaultTrigger()

            cls.DeleteFieldsIfExists()

            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Finalizando carga de estructura de almacenamiento de libros")
            ' Runs after the book structure verification of block 11 and uses the system
            ' connection string of the passed configuration.
            BL.FinaleBookVerificationStruct(ConnectionObject.SystemConnectionString)
            AventarDeTranscurre()
        End If

        paso += 1


        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Cargando definiciones de estructura de plugins ")
            ' Also receives ProgressTable, so plugin verification can report into the same table.
            CLS_AppExtAssemblyInfo.VerifyInstalledAssemblies(Me.ProgressTable)
            AventarDeTranscurre()
        End If

        paso += 1

        If [Step] <= paso Then
            ReportarAvanceBarraProgreso($"Paso {paso} de {steps}: Actualizando versión del producto")


            Dim estuderBL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
            estuderBL.Save()

            AventarDeTranscurre()
        End If

        paso += 1
        ' Reached only when every block has run or was skipped. All failures leave as exceptions,
        ' so this method never returns False.
        Return True
    End Function

    ''' <summary>
    ''' Adds rows keyed 1 to 3 in _Step, matching the step numbers that ImportLibrary passes to
    ''' UpdateProgress. Any error is rethrown with a prefix naming this method.
    ''' </summary>
    Private Sub InitializeImportLibraryProgressTable()
        Try
            If ImportLibraryProgressTable Is Nothing Then ImportLibraryProgressTable = New StepProgressTableDataTable

            Dim row As StepProgressTableRow = ImportLibraryProgressTable.NewStepProgressTableRow()
            row._Step = 1
            row.StepDescription = "Creación de Base de Datos de Contraseñas"
            ImportLibraryProgressTable.Rows.Add(row)

            row = ImportLibraryProgressTable.NewStepProgressTableRow()
            row._Step = 2
            row.StepDescription = "Creación de Base de Datos de Estudiante"
            ImportLibraryProgressTable.Rows.Add(row)

            row = ImportLibraryProgressTable.NewStepProgressTableRow()
            row._Step = 3
            row.StepDescription = "Creación de Base de Datos de Libros"
            ImportLibraryProgressTable.Rows.Add(row)

        Catch ex As Exception
            Dim msg As String = String.Format("Chk_NetCore.CLS_Project Error trapped while InitializeImportLibraryProgressTable.{0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub


    ''' <summary>
    ''' Does nothing and returns False when the configuration is not valid. Otherwise each creation
    ''' runs inside its own Try, so a failure in one does not stop the others, and True is returned
    ''' even if all three fail. For example, if the password database throws "X", row 1 gets message
    ''' "X" and result False, and the Estuder database is still created.
    ''' </summary>
    Public Function ImportLibrary(ByVal nProject As CLS_ProjectInfo, ByVal WindowsAuth As Boolean) As Boolean
        Dim ret As Boolean = False
        Dim BL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

        If BL.ConfigurationIsValid(nProject, WindowsAuth) Then
            Try
                BL.CreatePassDatabase(nProject)
                UpdateProgress(1, "Se creó con éxito la Base de datos", True)
            Catch ex As Exception
                UpdateProgress(1, ex.Message, False)
            End Try

            Try
                BL.CreateEstuderDatabase(nProject)
                UpdateProgress(2, "Se creó con éxito la Base de datos", True)
            Catch ex As Exception
                UpdateProgress(2, ex.Message, False)
            End Try

            Try
                BL.CreateEbookDatabase(nProject)
                UpdateProgress(3, "Se creó con éxito la Base de datos", True)
            Catch ex As Exception
                UpdateProgress(3, ex.Message, False)
            End Try

            ret = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Finds the row for a step with a DataTable filter; step 2 gives "[_Step] = 2". If no row
    ''' matches, nothing changes. The method always returns True.
    ''' </summary>
    Private Function UpdateProgress(ByVal _Step As Integer, ByVal ImportResultMessage As String, ByVal ImportResult As Boolean) As Boolean
        Dim ImportResultTable() As StepProgressTableRow = ImportLibraryProgressTable.Select(String.Format("[_Step] = {0}", _Step), String.Empty, DataViewRowState.CurrentRows)
        If (Not ImportResultTable Is Nothing) AndAlso (ImportResultTable.Length > 0) Then
            Dim currentRow As StepProgressTableRow = ImportResultTable(0)
            currentRow.StepMessage = ImportResultMessage
            currentRow.StepResult = ImportResult
        End If

        Application.DoEvents()
        Return True
    End Function


    ''' <summary>
    ''' Creates project
    ''' </summary>
    ''' <param name="LicenseServiceProxy">Proxy to remote server</param>
    Public Function CreateProject(ByVal LicenseInfo As CLS_LicenseInfo, ByVal Project As CLS_ProjectInfo, ByVal CreatePassDatabase As Boolean, ByVal CreateEstuderDatabase As Boolean, ByVal CreateEbookDatabase As Boolean, ByVal LicenseServiceProxy As CLS_LicenseServiceProxy, ByVal WindowsAuth As Boolean) As Boolean
        ' Value is added to and never reset, so it continues from wherever the constructor or an
        ' earlier call left it.
        Try
            ProgressRow.Maximum = 15
            ProgressRow.Message = "Inicio de verificación de proyecto"
            Application.DoEvents()

            If Project Is Nothing Then Throw New Exception("El proyecto no ha sido cargado")

            ProgressRow.Value += 1
            ProgressRow.Message = "Verificando la configuración del proyecto"
            Application.DoEvents()

            Dim BL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            If Not BL.ConfigurationIsValid(Project, WindowsAuth) Then Throw New Exception("La configuración del proyecto no es válida")

            ProgressRow.Value += 1
            ' Each of the three databases is either created, where a False result aborts the whole
            ' creation, or only has its existing schema checked.
            If CreatePassDatabase Then
                ProgressRow.Message = "Creando base de datos de contraseñas"
                Application.DoEvents()
                If Not BL.CreatePassDatabase(Project) Then Throw New Exception("No es posible conectarse a las bases de datos del proyecto")
            Else
                ProgressRow.Message = "Verificando estructura de base de datos de contraseñas"
                Application.DoEvents()
                BL.VerifyPasswordsDatabaseSchema(Project)
            End If

            ProgressRow.Value += 1
            If CreateEstuderDatabase Then
                ProgressRow.Message = "Creando base de datos de Estuder"
                Application.DoEvents()
                If Not BL.CreateEstuderDatabase(Project) Then Throw New Exception("No es posible conectarse a las bases de datos del proyecto")
            Else
                ProgressRow.Message = "Verificando estructura de base de datos de Estuder"
                Application.DoEvents()
                BL.VerifyEstuderDatabaseSchema(Project)
            End If

            ProgressRow.Value += 1
            If CreateEbookDatabase Then
                ProgressRow.Message = "Creando base de datos de ebookdoc"
                Application.DoEvents()
                If Not BL.CreateEbookDatabase(Project) Then Throw New Exception("No es posible conectarse a las bases de datos del proyecto")
            Else
                ProgressRow.Message = "Verificando estructura de base de datos de ebookdoc"
                Application.DoEvents()
                BL.VerifyEbookDatabaseSchema(Project)
            End If

            ProgressRow.Value += 1
            ProgressRow.Message = "Cargando parámetros de aplicación"
            Application.DoEvents()

            ' Replaces the shared configuration with one built from this project before the
            ' verification calls below. They read their connection strings from [GLOBAL].CONFIG,
            ' so this block must come first.
            [GLOBAL].CONFIG = BL.GetConnectionStringsObject(Project)
            [GLOBAL].CONFIG.LoadXMLSchema()
            [GLOBAL].CONFIG.Save()
            [GLOBAL].CONFIG.Read()

            ProgressRow.Value += 1
            Application.DoEvents()
            ProgressRow.Message = "Creando o actualizando base de datos de ebookdoc"
            Application.DoEvents()
            BL.EbookDatabaseVerification([GLOBAL].CONFIG.SystemConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Creando o actualizando base de datos de Estuder"
            Application.DoEvents()
            BL.EstuderDatabaseVerification([GLOBAL].CONFIG.EstuderConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Creando o actualizando base de datos secundaria"
            Application.DoEvents()
            BL.PassDatabaseVerification([GLOBAL].CONFIG.PassConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Creando usuario local"
            Application.DoEvents()

            ' Always reloads the user. If no user has the current login, it falls back to
            ' GetFirstUser, and it aborts when both lookups return Nothing.
            [GLOBAL].gUsuario = CLS_USUARIO.GetUsuaurioByLogin_([GLOBAL].UserName)
            If [GLOBAL].gUsuario Is Nothing Then
                [GLOBAL].gUsuario = CLS_USUARIO.GetFirstUser
            End If

            If [GLOBAL].gUsuario Is Nothing Then Throw New Exception("No fue posible cargar el usuario actual")


            Dim VerifyBookStruct As New CLS_InternalBook_StructVerification With {.ProgressTable = Me.ProgressTable}
            VerifyBookStruct.ExecuteBookVerification()


            ProgressRow.Value += 1
            ProgressRow.Message = "Finalizando creación de estructura de base de datos para almacenar libros"
            Application.DoEvents()

            BL.FinaleBookVerificationStruct([GLOBAL].CONFIG.SystemConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Verificando permisos de descarga eBookCreator"
            Dim BusinessLayerCicloFirmas As New CLS_CicloDeFirmasBAL
            BusinessLayerCicloFirmas.VerificaPermisivoCicloFirmas()

            ProgressRow.Value += 1
            ProgressRow.Message = "Verificando permisos de descarga eBook"
            Dim IntegratorBal As New CLS_IntegratorConfig_BAL
            IntegratorBal.VerifyIntegratorPermits()

            ProgressRow.Value += 1
            ProgressRow.Message = "Creando información de proyecto en servidor de licencias. Favor de esperar une momento"
            Application.DoEvents()

            ' The license server assigns the project Id, and it is written back into the caller's
            ' Project object.
            Project.Id = LicenseServiceProxy.CreateProject(Project)

            ProgressRow.Value += 1
            ProgressRow.Message = "Actualizando información del proyecto en el cliente"
            Application.DoEvents()
            ' The configuration is saved a second time here because the Save above ran before the
            ' license server had returned the Id.
            [GLOBAL].CONFIG.ProjectCode = Project.Id
            [GLOBAL].CONFIG.Save()

            ProgressRow.Value += 1
            ProgressRow.Message = "Guardando licencia recibida del servidor"
            Application.DoEvents()
            BL.SaveLicenseToLocalServer(Project, LicenseInfo)

            ProgressRow.Value += 1
            ProgressRow.Message = "Actualizando versión del producto"
            Application.DoEvents()

            Dim estuderBL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
            Dim entityObject As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo = estuderBL.GetEntityObject
            ' When no product record exists yet, a new entity is created so that the version can
            ' still be saved.
            If entityObject Is Nothing Then entityObject = New LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo

            entityObject.EstuderVersion = "5.2.2.4"
            estuderBL.Save(entityObject)

            ProgressRow.Value += 1
            Return True
        Catch ex As Exception
            ' Every failure is wrapped into a new exception that carries only the original
            ' message, with a prefix naming the command.
            Dim msg As String = String.Format("CmdFinalizar_Click Error trapped.{0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


    ''' <summary>
    ''' Copy project
    ''' </summary>
    Public Function CopyProject(ByVal LicenseInfo As CLS_LicenseInfo, ByVal SourceProjectInfo As CLS_ProjectInfo, ByVal TargetProjectInfo As CLS_ProjectInfo, ByVal LicenseServiceProxy As CLS_LicenseServiceProxy, ByVal WindowsAuth As Boolean) As Integer
        Try
            ' Uses a range of 16. The null checks for source and target run before any connection
            ' is opened.
            ProgressRow.Maximum = 16
            ProgressRow.Message = "Inicio de copia de proyecto"
            Application.DoEvents()

            If SourceProjectInfo Is Nothing Then Throw New Exception("El proyecto origen no ha sido cargado")

            ProgressRow.Value += 1
            ProgressRow.Message = "Inicio de copia de proyecto"
            Application.DoEvents()

            If TargetProjectInfo Is Nothing Then Throw New Exception("El proyecto destino no ha sido cargado")

            ProgressRow.Value += 1
            ProgressRow.Message = "Verificando conexión de proyecto origen"
            Application.DoEvents()

            Dim BL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            ' Checks only that the source databases can be reached; the target is checked next, as
            ' a configuration only.
            If Not BL.VerifyConnectionToProjectDatabases(SourceProjectInfo) Then Throw New Exception("No se pudo conectar con las bases de datos del proyectodestino")
            ProgressRow.Value += 1
            ProgressRow.Message = "Verificando la configuración del proyecto de destino"
            Application.DoEvents()

            If Not BL.ConfigurationIsValid(TargetProjectInfo, WindowsAuth) Then Throw New Exception("La configuración del proyecto destino no es válida")

            ProgressRow.Value += 1
            ProgressRow.Message = "Copiando base de datos de contraseñas"
            Application.DoEvents()
            Dim SMOBL As New CLS_SMO
            ' Each copy builds source and target connection info from the server, user, password
            ' and database of the matching database kind. The first copy that reports failure
            ' aborts, and copies already made are left in place.
            If Not SMOBL.CopyDatabase(New CLS_SQLConnectionInfo(SourceProjectInfo.PasswordServer, SourceProjectInfo.PasswordUser, SourceProjectInfo.PasswordPassword, SourceProjectInfo.PasswordDatabase), New CLS_SQLConnectionInfo(TargetProjectInfo.PasswordServer, TargetProjectInfo.PasswordUser, TargetProjectInfo.PasswordPassword, TargetProjectInfo.PasswordDatabase)) Then Throw New Exception("No se pudo copiar la Base de Datos de contraseñas")

            ProgressRow.Value += 1
            ProgressRow.Message = "Copiando base de Estuder"
            Application.DoEvents()
            If Not SMOBL.CopyDatabase(New CLS_SQLConnectionInfo(SourceProjectInfo.EstuderServer, SourceProjectInfo.EstuderUser, SourceProjectInfo.EstuderPassword, SourceProjectInfo.EstuderDatabase), New CLS_SQLConnectionInfo(TargetProjectInfo.EstuderServer, TargetProjectInfo.EstuderUser, TargetProjectInfo.EstuderPassword, TargetProjectInfo.EstuderDatabase)) Then Throw New Exception("No se pudo copiar la Base de Datos de Estuder")

            ProgressRow.Value += 1
            ProgressRow.Message = "Se está copiando la Base de Datos de Libros. Este proceso puede ser tardado, favor de tener paciencia"
            Application.DoEvents()
            If Not SMOBL.CopyDatabase(New CLS_SQLConnectionInfo(SourceProjectInfo.EbookServer, SourceProjectInfo.EbookUser, SourceProjectInfo.EbookPassword, SourceProjectInfo.EbookDatabase), New CLS_SQLConnectionInfo(TargetProjectInfo.EbookServer, TargetProjectInfo.EbookUser, TargetProjectInfo.EbookPassword, TargetProjectInfo.EbookDatabase)) Then Throw New Exception("No se pudo copiar la Base de Datos de e-books")

            ProgressRow.Value += 1
            ProgressRow.Message = "Cargando parámetros de aplicación"
            Application.DoEvents()

            ' Set only after all three copies, so the verification steps below run against the
            ' copied target databases.
            [GLOBAL].CONFIG = BL.GetConnectionStringsObject(TargetProjectInfo)
            [GLOBAL].CONFIG.LoadXMLSchema()
            [GLOBAL].CONFIG.Save()
            [GLOBAL].CONFIG.Read()

            ProgressRow.Value += 1
            Application.DoEvents()
            ProgressRow.Message = "Creando o actualizando base de datos de ebookdoc"
            Application.DoEvents()
            BL.EbookDatabaseVerification([GLOBAL].CONFIG.SystemConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Creando o actualizando base de datos de Estuder"
            Application.DoEvents()
            BL.EstuderDatabaseVerification([GLOBAL].CONFIG.EstuderConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Creando o actualizando base de datos de contraseñas"
            Application.DoEvents()
            BL.PassDatabaseVerification([GLOBAL].CONFIG.PassConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Creando usuario local"
            Application.DoEvents()

            ' Unlike CreateProject, there is no fallback and no check for Nothing before book
            ' verification runs.
            [GLOBAL].gUsuario = CLS_USUARIO.GetUsuaurioByLogin_([GLOBAL].UserName)
            Dim VerifyBookStruct As New CLS_InternalBook_StructVerification With {.ProgressTable = Me.ProgressTable}
            VerifyBookStruct.ExecuteBookVerification()


            ProgressRow.Value += 1
            ProgressRow.Message = "Finalizando creación de estructura de base de datos para almacenar libros"
            Application.DoEvents()

            BL.FinaleBookVerificationStruct([GLOBAL].CONFIG.SystemConnectionString)


            ProgressRow.Value += 1
            ProgressRow.Message = "Actualizando versión del producto"
            Application.DoEvents()

            Dim estuderBL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
            estuderBL.Save()

            ProgressRow.Value += 1
            ProgressRow.Message = "Creando información de proyecto en servidor de licencias. Favor de esperar une momento"
            Application.DoEvents()

            ' The new Id is only returned. It is not stored in TargetProjectInfo or in
            ' [GLOBAL].CONFIG, unlike the Id in CreateProject.
            Dim NewProjectId As Integer = LicenseServiceProxy.CreateProject(TargetProjectInfo)


            ProgressRow.Value += 1
            ProgressRow.Message = "Guardando licencia recibida del servidor"
            Application.DoEvents()
            BL.SaveLicenseToLocalServer(TargetProjectInfo, LicenseInfo)

            ProgressRow.Value += 1

            Return NewProjectId
        Catch ex As Exception
            ' Wraps failures the same way CreateProject does, keeping only the original message.
            Dim msg As String = String.Format("CmdCopy_Click Error trapped.{0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Called after each verification block finishes. It adds 10 to the row value and advances
    ''' Step, which is what lets a later call skip the blocks already done. Starting from 0, the
    ''' first block leaves Value at 10 and sends "timeout:10" when a pipe is set.
    ''' </summary>
    Private Sub AventarDeTranscurre()
        ProgressRow.Value += 10
        [Step] += 1
        Application.DoEvents()

        If namedPipeClientStream IsNot Nothing Then
            WriteLine("timeout:" & ProgressRow.Value.ToString)

        End If
    End Sub

    ''' <summary>
    ''' Changes only the message; the value moves only in AventarDeTranscurre.
    ''' </summary>
    Private Sub ReportarAvanceBarraProgreso(ByVal MensajeDeProgreso As String)
        ProgressRow.Message = MensajeDeProgreso
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sends the text as ASCII bytes with no separator, so two progress writes reach the pipe back
    ''' to back, for example "timeout:10timeout:20".
    ''' </summary>
    Private Sub WriteLine(ByVal vararg As String)
        Dim arr = System.Text.Encoding.ASCII.GetBytes(vararg)
        namedPipeClientStream.Write(arr, 0, arr.Length)
    End Sub
End Class
