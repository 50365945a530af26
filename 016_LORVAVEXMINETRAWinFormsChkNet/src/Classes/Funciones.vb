Imports System.IO

Namespace Classes

    ''' <summary>
    ''' Steps of the download, update and installation of a satellite, in the order they run.
    ''' </summary>
    Public Enum StepTypeUpdate
        SearchSatellite
        DownloadSatellite
        KillProcess
        BackupFiles
        CompressFiles
        BackupDB
        UnzipSatellite
        MoveFiles
        CHK
        DeleteZip
    End Enum

    ''' <summary>
    ''' State of a step, as the installer windows show it.
    ''' </summary>
    Public Enum StatusStepType
        _Waiting
        _Processing
        _Completed
        _Error
    End Enum

    ''' <summary>
    ''' Requirements checked before an update or installation.
    ''' </summary>
    Public Enum VerifySteps
        Connection
        PermissionFolder
        AvaliableSpace
        BackupPermission
        Dependence
    End Enum

    ''' <summary>
    ''' Texts and names shared by the installer: the messages it reports and logs, the names of the
    ''' notices it raises through its callback, and the pipe through which a satellite's check
    ''' reports its progress.
    ''' </summary>
    Public Module Funciones

        ''' <summary>
        ''' State of the work on one project of a migration.
        ''' </summary>
        Public Enum StatusProcess
            Waiting
            Processing
            Completed
            [Error]
        End Enum

        Public Const SHORT_NOMBRE_ENTIDAD As String = "el proveedor"

        ' Notices raised through CLS_BackgroundCallBack (StepCustom).
        Public Const PROCESS_STARTED As String = "PROCESS_STARTED"
        Public Const PROCESS_COMPLETED As String = "PROCESS_COMPLETED"
        Public Const PROCESS_ERROR As String = "PROCESS_ERROR"
        Public Const PROCESS_FINISHED As String = "PROCESS_FINISHED"
        Public Const VERIFY_COMPLETED As String = "VERIFY_COMPLETED"
        Public Const SHOW_WARNING_STEP As String = "SHOW_WARNING_STEP"
        Public Const SHOW_WARNING_PRODUCT_UPDATE As String = "SHOW_WARNING_PRODUCT_UPDATE"
        Public Const SHOW_WARNING_PRODUCT_VERIFY_STEP As String = "SHOW_WARNING_PRODUCT_VERIFY_STEP"

        ' The pipe a satellite's check writes to: "[PROGRESS]n" while it runs, "[ERROR]:text" when it
        ' fails. The read buffer is padded with NUL characters, which are removed.
        Public Const PipeServerName As String = "ConnectionServer"
        Public Const PipeMessagePercent As String = "[PROGRESS]"
        Public Const PipeMessageError As String = "[ERROR]:"
        Public Const PipeMessageHead As String = vbNullChar

        ' Log of an installation.
        Public Const LogFilePrefix As String = "Instalacion"
        Public Const logPrefix As String = "{0}: {1}"
        Public Const logformat As String = "{0}{1}"

        ''' <summary>
        ''' Folder under the user's application data where the downloads are kept.
        ''' </summary>
        Public Const satellite_controls_update As String = "SatelliteUpdates"

        ''' <summary>
        ''' Configuration file that an updated satellite's check reads from the program folder.
        ''' </summary>
        Public ReadOnly Property UpdateConfigFileName As String
            Get
                Return Path.Combine(Application.StartupPath, "Lorvavex.config")
            End Get
        End Property

        ' Requirements.
        Public Const check_internet_connection_PCL As String = "Verificando la conexión a Internet..."
        Public Const check_internet_connection_PCL_OK As String = "Correcto"
        Public Const check_internet_connection_PCL_ERROR As String = "No hay conexión a Internet."
        Public Const internal_error_check_ist_connection_PCL As String = "Error al verificar el requisito: {0}"
        Public Const check_Disk_Permission_PCL As String = "Verificando los permisos de la carpeta del programa..."
        Public Const check_Disk_Permission_PCL_ERROR As String = "No hay permisos sobre la carpeta del programa; ejecute como administrador."
        Public Const verify_DiskSpace_PCL As String = "Verificando el espacio disponible en disco..."
        Public Const disk_error_avaiableSpce_PCL As String = "No hay espacio suficiente en disco (se requiere más de 1 GB)."
        Public Const warning_localdb_avaiableSpace_PCL As String = "El respaldo de las bases de datos locales requiere {0} GB y no hay espacio suficiente."
        Public Const warning_backup_avaiableSpace_PCL As String = "El respaldo de las bases de datos requiere {0} GB en el servidor."
        Public Const backup_permission_verify As String = "Verificando los permisos de respaldo de las bases de datos..."
        Public Const backup_permission_error As String = "El usuario no tiene permiso para respaldar las bases de datos."
        Public Const verifyDependencies As String = "Verificando las dependencias del producto..."
        Public Const verifySatellite As String = "El producto no tiene dependencias pendientes."
        Public Const verifyDependenciesOf As String = "{0} requiere el producto {1}; instálelo primero o solicítelo a {2}."
        Public Const internal_error_InstallDependency As String = "Error al instalar la dependencia: {0}"

        ' Download steps.
        Public Const checkigSatellite As String = "Buscando la versión del producto..."
        Public Const checkigSatelliteDone As String = "Versión del producto localizada."
        Public Const msgCheckingPing As String = "Comprobando la conexión con el servidor de productos..."
        Public Const msgError As String = "No hay conexión con el servidor de productos."
        Public Const excepMsgInstallationRefNotFound As String = "No se encontró la dirección de descarga de la versión."
        Public Const gralUpdateMessage As String = "Aviso de {0} sobre esta actualización: {1}"
        Public Const internal_error_found_message As String = "Se produjo un error: {0}"
        Public Const msgDwonloadCompleted As String = "Descarga terminada."
        Public Const Checking_Satellite_Process As String = "Buscando el programa en ejecución..."
        Public Const strProcessCancelled As String = "El proceso fue cancelado."
        Public Const Message_Satellite_InstallationProcess As String = "El programa {0} está abierto y se cerrará para continuar.{1}¿Desea continuar?"
        Public Const ClosingFormMessageBoxTitle As String = "Cerrar programa"
        Public Const strInstallationCancel As String = "La instalación fue cancelada por el usuario."
        Public Const Message_StepKillProcess_Done As String = "El programa no está en ejecución."
        Public Const internal_error_search_program As String = "Error al buscar el programa en ejecución: {0}"
        Public Const copyingFilesProcess As String = "Respaldando los archivos de la versión actual..."
        Public Const Message_backup_file_process As String = "Respaldando {0}"
        Public Const Message_backup_file_done As String = "Archivos de la versión actual respaldados."
        Public Const msgCompressingFiles As String = "Comprimiendo el respaldo..."
        Public Const msgZipFileNameFormat As String = "{0}_{1}.zip"
        Public Const msgCompressFileZipStatus As String = "Comprimiendo {0}"
        Public Const Message_StepCompressFiles_Done As String = "Respaldo comprimido."

        ' Database backup.
        Public Const NOT_EXIST_PRJ_FOR_INSTALL As String = "No hay un proyecto seleccionado para la instalación."
        Public Const VerifyingProjectDatabases As String = "Verificando las bases de datos del proyecto..."
        Public Const ProjectVerifyError As String = "No es posible conectarse a las bases de datos del proyecto."
        Public Const BackupDatabases As String = "Respaldando las bases de datos del proyecto..."
        Public Const BackupDoneMessage As String = "Respaldo de las bases de datos terminado."
        Public Const BackupDoneMessage2 As String = "Sin respaldo de las bases de datos ({0} MB)."

        ' Unzip, move and check.
        Public Const msgUnzipping As String = "Descomprimiendo la versión..."
        Public Const valFileNotFound As String = "No se encontró el archivo descargado."
        Public Const msgUnzippiFileStatus As String = "Descomprimiendo {0}"
        Public Const Message_StepUnZipFile_Done As String = "Versión descomprimida."
        Public Const Message_StepMoveFiles As String = "Copiando los archivos de la versión..."
        Public Const message_move_file As String = "Copiando {0}"
        Public Const Message_StepMoveFiles_Done As String = "Archivos de la versión copiados."
        Public Const msgExecutingSateliteInstallation As String = "Ejecutando la instalación del producto..."
        Public Const no_install_proccess As String = "La versión no tiene proceso de instalación."
        Public Const BDError_projectConfiguration As String = "La configuración de las bases de datos del proyecto no es válida."
        Public Const excepNotInstallationNeeded As String = "{0} no requiere proceso de instalación."
        Public Const internal_error_CHK_NET_execute As String = "No fue posible actualizar las bases de datos ({1}). ¿Desea reintentar? Si el problema continúa, consulte a {0}."
        Public Const BDError As String = "Error en las bases de datos"
        Public Const StartProcess As String = "El programa de instalación no informó su avance."
        Public Const msg_satelliteSetupOpened As String = "Instalación del producto terminada."
        Public Const Message_StepExecuteChk_Done As String = "Instalación del producto terminada."

        ' Cleaning.
        Public Const msgDeletingSetupFiles As String = "Borrando los archivos de instalación..."
        Public Const checking_path_zip As String = "Revisando la carpeta de descargas..."
        Public Const Message_StepDeleteZip_Error As String = "No fue posible registrar la baja de la versión anterior en el servidor de productos."
        Public Const Message_StepDeleteZip_Done As String = "Archivos de instalación borrados."
        Public Const internal_error_FilterFilesToDelete As String = "Error al seleccionar los archivos a borrar: {0}"
        Public Const inter_error_updateDLLsFile As String = "Error al registrar los archivos instalados: {0}"
        Public Const InvalidFileMessage As String = "No se encontró el respaldo de la versión anterior."
        Public Const internal_error_deletingUnzipedDirectory As String = "Error al recuperar el respaldo: {0}"
        Public Const removing_file_backupSatellite As String = "Restaurando {0}"

        ' Whole processes.
        Public Const msgUpdateSatelliteError As String = "Error al actualizar el producto: {0}"
        Public Const msgNewInstallSatelliteError As String = "Error al instalar el producto: {0}"
        Public Const msgUpdateProductError As String = "Error al actualizar el producto {0}: {1}"
        Public Const msgUpdateProjectError As String = "Error al actualizar el proyecto: {0}"
        Public Const msgGetUpdatesError As String = "Error al buscar las actualizaciones: {0}"

    End Module

End Namespace
