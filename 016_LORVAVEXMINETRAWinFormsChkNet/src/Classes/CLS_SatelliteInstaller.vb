' Downloads, backs up, installs and rolls back satellite program packages for one or more
' projects, and reports every step to the UI through a CLS_BackgroundCallBack. The outer class
' holds the run's options (database backup, DLL-only, install versus update) and orchestrates the
' work. The nested CLS_Processes does the work for one satellite. Each of its steps is a Boolean
' function that fires StatusStep or StatusVerifyStep objects and, when it fails, undoes earlier
' steps itself. SatelliteName, OldVersion and NewVersion must be set before Initialize is called,
' because CLS_PathFiles copies them to build every folder and file path. The full update runs
' FindSatellite, DownloadVersion, KillProcess, BackCurrentVersion, CompressBackupFiles, BackupDB,
' unZipFile, MoveFiles, ExecuteCHK and DeleteZip, and stops at the first False; requirement checks
' run beforehand and report their outcome through callback events rather than through return
' values.
Imports System.Security.Principal
Imports System.IO
Imports Ionic.Zip
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.ProductsService
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Classes
Imports System.Reflection
Imports LORVAVEX.MINETRA.Chk_Net
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Controls
Imports System.Threading

Namespace Classes
    ''' <summary>
    ''' Holds the settings of one run and the public entry points. Each entry point builds new
    ''' CLS_Processes objects and copies CallBack into them, so CallBack must be set before any
    ''' entry point is called. PostCallbackString dereferences it without a null test, so a Nothing
    ''' CallBack makes the bracketing events throw.
    ''' </summary>
    Public Class CLS_SatelliteInstaller

        Public Property ProductsList As List(Of CLS_ProductoSatelliteInfo)
        ''' <summary>
        ''' SatelliteName and SatelliteVersion are used only by VerifyRequirementInstall, which
        ''' passes them to CheckRulesDependencia. The pipelines take names and versions from their
        ''' CLS_ProductInfo argument instead.
        ''' </summary>
        Public Property SatelliteName As String
        Public Property SatelliteVersion As String
        ''' <summary>
        ''' Decides only whether DeleteZip runs at the end of a pipeline. The CLS_Processes created
        ''' by UpdateSatellite(ProductInfo) and NewInstallSatellite always get KeepDownloadedFile =
        ''' True, so their rollbacks keep the downloaded zip. The one created by DownloadSatellite
        ''' keeps False, so its rollbacks delete the zip.
        ''' </summary>
        Public Property KeepDownloadedFile As Boolean
        Public Property CallBack As CLS_BackgroundCallBack
        Public Property ProjectsList As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
        ''' <summary>
        ''' Collects the CLS_InstalacionInfo returned by each FindSatellite that succeeds.
        ''' UpdateSatellite(ProjectInfo) looks entries up by exact product name and new version so
        ''' that ExecuteCHK does not have to fetch the record again.
        ''' </summary>
        Public Property Installations As List(Of CLS_InstalacionInfo)
        ''' <summary>
        ''' Project handed to CLS_Processes.ProyectInfo by UpdateSatellite(ProductInfo) and
        ''' NewInstallSatellite. BackupDB throws NOT_EXIST_PRJ_FOR_INSTALL when it is Nothing and a
        ''' backup is due, and ExecuteCHK verifies its databases.
        ''' </summary>
        Public Property ProyectINFOInstall As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        ''' <summary>
        ''' Set only when every step of UpdateSatellite(ProductInfo) or NewInstallSatellite returned
        ''' True. Any earlier Return, or a caught exception, leaves the previous value in place.
        ''' </summary>
        Public Property installComplete As Boolean
        ''' <summary>
        ''' Set by VerifyRequirementInstall. It becomes True when none of the checks threw, even if
        ''' some check reported an _Error status to the UI.
        ''' </summary>
        Public Property VerifyComplete As Boolean
        ''' <summary>
        ''' Chooses NewInstallSatellite over UpdateSatellite(ProductInfo) in NewInstallSatellites.
        ''' It is also copied into ProcessToPerform, which makes unZipFile, MoveFiles and ExecuteCHK
        ''' undo with BackStepInstallProcessError instead of Rollback.
        ''' </summary>
        Public Property isInstallProcess As Boolean
        ''' <summary>
        ''' When True, both pipelines pass False to BackupDB and skip ExecuteCHK, so only the file
        ''' replacement and the clean-up happen.
        ''' </summary>
        Public Property OnlyUpdateDlls As Boolean
        ''' <summary>
        ''' Copied from CLS_Processes.backupSize after DiskSpace in VerifyRequirementInstall. It is
        ''' in whatever unit CLS_ProductsProcess.CheckSizeBackupDB returns.
        ''' </summary>
        Public Property backupSize As Double
        ''' <summary>
        ''' User-level switch. When False, the install and update pipelines pass False to BackupDB
        ''' whatever the package rules say.
        ''' </summary>
        Public Property doBackup As Boolean

        ''' <summary>
        ''' Installations starts as an empty list, so the Add and Find calls in the pipelines never
        ''' meet Nothing, and database backup is on by default.
        ''' </summary>
        Public Sub New()
            Installations = New List(Of CLS_InstalacionInfo)
            doBackup = True
        End Sub

        ''' <summary>
        ''' Product row extended with the version offered by the server (NewVersion) and a
        ''' per-product outcome code. UpdateSatellite(ProjectInfo) writes 2 after a successful
        ''' ExecuteCHK and 3 after a failed one, and CLS_ProjectInfo.UpdateCompleted reads those
        ''' codes.
        ''' </summary>
        Public Class CLS_ProductInfo
            Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo
            Public Property NewVersion As String
            Public Property UpdateCompleted As Int32
            ''' <summary>
            ''' Builds a CLS_ProductInfo from a base product by copying, through reflection, every
            ''' writable public property of the source's runtime type. The copy is shallow:
            ''' reference-valued properties are shared with the source. NewVersion and
            ''' UpdateCompleted keep their defaults (Nothing and 0) when the source is the base
            ''' type. The source must be a CLS_ProductoSatelliteInfo or a CLS_ProductInfo, because
            ''' SetValue on the destination throws for a property declared on some other subclass.
            ''' </summary>
            Public Shared Function Convert(SourceObject As CLS_ProductoSatelliteInfo) As CLS_ProductInfo
                Try
                    ' A Nothing source is turned into the same wrapped exception as any copy
                    ' failure, so callers see a single error shape.
                    If SourceObject Is Nothing Then
                        Throw New Exception("Source Object is Nothing")
                    End If
                    Dim DestinationObject As New CLS_ProductInfo
                    ' GetProperties with no binding flags returns the public properties of the
                    ' runtime type, inherited ones included.
                    Dim FieldsInfo As Reflection.PropertyInfo() = SourceObject.GetType().GetProperties()

                    If FieldsInfo IsNot Nothing Then
                        If FieldsInfo.Length > 0 Then
                            For i As Int32 = 0 To FieldsInfo.Length - 1
                                Dim item As Reflection.PropertyInfo = FieldsInfo(i)
                                ' Read-only properties are skipped, so computed properties on the
                                ' source are not copied.
                                If item.CanWrite Then
                                    item.SetValue(DestinationObject, item.GetValue(SourceObject, Nothing), Nothing)
                                End If
                            Next
                        End If
                    End If

                    Return DestinationObject
                Catch ex As Exception
                    Dim strError As String = String.Format("ERROR convert product (syncronize products): {0}", ex.Message)
                    Console.WriteLine(strError)
                    Throw New Exception(strError)
                End Try
            End Function
        End Class

        ''' <summary>
        ''' Project extended with the products chosen for update, the result of the
        ''' backup-permission check and whether its databases should be backed up.
        ''' </summary>
        Public Class CLS_ProjectInfo
            Inherits LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            Public Property ProductsListInfo As List(Of CLS_ProductInfo)
            ''' <summary>
            ''' Written by CLS_Processes.BackupPermission. UpdateSatellite(ProjectInfo) returns at
            ''' once for a project where it is False.
            ''' </summary>
            Public Property BackupPermission As Boolean

            ''' <summary>
            ''' Combines the product outcomes: 2 when every product holds 2, otherwise 3. A Nothing
            ''' or empty product list counts as success. Example: codes {2, 2, 3} stop at the third
            ''' item and give 3; codes {2, 2} give 2. A product that was never processed keeps 0 and
            ''' so also makes the project report 3.
            ''' </summary>
            Public ReadOnly Property UpdateCompleted As Int32
                Get
                    Dim result As Boolean = True
                    If ProductsListInfo IsNot Nothing Then
                        If ProductsListInfo.Count > 0 Then
                            For Each productItem As CLS_ProductInfo In ProductsListInfo
                                If productItem.UpdateCompleted <> 2 Then
                                    result = False
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If Not result Then
                        Return 3
                    End If

                    Return 2
                End Get
            End Property
            ''' <summary>
            ''' Read by DiskSpace to add this project's backup size, by BackupPermission to decide
            ''' whether permission must be tested, and by UpdateSatellite(ProjectInfo) as the
            ''' argument to BackupDB.
            ''' </summary>
            Public Property DoBackup As Boolean

            ''' <summary>
            ''' Same reflection copy as CLS_ProductInfo.Convert. ProductsListInfo, BackupPermission
            ''' and DoBackup keep Nothing, False and False when the source is the base project type.
            ''' A converted project is therefore skipped by UpdateSatellite(ProjectInfo) until
            ''' BackupPermission has run on it. The read-only UpdateCompleted is never copied.
            ''' </summary>
            Public Shared Function Convert(SourceObject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) As CLS_ProjectInfo
                Try
                    If SourceObject Is Nothing Then
                        Throw New Exception("Source Object is Nothing")
                    End If
                    Dim DestinationObject As New CLS_ProjectInfo
                    Dim FieldsInfo As Reflection.PropertyInfo() = SourceObject.GetType().GetProperties()

                    If FieldsInfo IsNot Nothing Then
                        If FieldsInfo.Length > 0 Then
                            For i As Int32 = 0 To FieldsInfo.Length - 1
                                Dim item As Reflection.PropertyInfo = FieldsInfo(i)
                                If item.CanWrite Then
                                    item.SetValue(DestinationObject, item.GetValue(SourceObject, Nothing), Nothing)
                                End If
                            Next
                        End If
                    End If

                    Return DestinationObject
                Catch ex As Exception
                    Dim strError As String = String.Format("ERROR convert product (syncronize products): {0}", ex.Message)
                    Console.WriteLine(strError)
                    Throw New Exception(strError)
                End Try
            End Function
        End Class

        ''' <summary>
        ''' Progress payload for one pipeline step, sent to the UI as the Obj of a SHOW_WARNING_STEP
        ''' event. SetProgressStatus fills ProyectId, ProductName and Version, so the steps set only
        ''' CurrentStep, Status, ProgressAmount and Message.
        ''' </summary>
        Public Class StatusStep
            Public Property ProyectId As Integer
            Public Property ProductName As String
            Public Property Version As String
            Public Property CurrentStep As StepTypeUpdate
            Public Property Status As StatusStepType
            ''' <summary>
            ''' Percentage from 0 to 100 for the current step. Rollback helpers send values that
            ''' count down towards 0.
            ''' </summary>
            Public Property ProgressAmount As Integer
            Public Property Message As String
        End Class

        ''' <summary>
        ''' Payload for the requirement checks, sent under the SHOW_WARNING_PRODUCT_VERIFY_STEP
        ''' event name. ProductName is filled only by CheckRulesDependencia, with the name of a
        ''' missing dependency.
        ''' </summary>
        Public Class StatusVerifyStep
            Public Property ProductName As String
            Public Property CurrentStep As VerifySteps
            Public Property ProgressAmount As Integer
            Public Property Message As String
            Public Property Status As StatusStepType
        End Class

#Region "Process Interface"
        Partial Public Class CLS_Processes

#Region "Constructor"

            ''' <summary>
            ''' AvaiableDisk starts False, so the overall readiness flag stays False until
            ''' CheckConnection sets it.
            ''' </summary>
            Public Sub New()
                AvaiableDisk = False
            End Sub
#End Region

#Region "Propiedades"
            ''' <summary>
            ''' These three names feed CLS_PathFiles through Initialize and stamp every status event
            ''' through SetProgressStatus.
            ''' </summary>
            Public Property SatelliteName As String
            Public Property OldVersion As String
            Public Property NewVersion As String
            Public Property ProyectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            ''' <summary>
            ''' Installation record for SatelliteName and NewVersion, holding the download URL, the
            ''' rules (Reglas) and the file list (Archivos). FindSatellite and CheckRulesDependencia
            ''' fill it; DownloadVersion, ExecuteCHK and UpdateDLLsFile read it.
            ''' </summary>
            Public Property InstalacionInfo As CLS_InstalacionInfo
            Public Property Automatic As Boolean
            ''' <summary>
            ''' May be Nothing for SetProgressStatus and SetRequirementStatus, which then skip
            ''' firing. FindSatellite's bulletin event calls it directly and fails the step when it
            ''' is Nothing.
            ''' </summary>
            Public Property CallBack As CLS_BackgroundCallBack
            ''' <summary>
            ''' Read only by DeleteDownloadFile during rollback: when True, the downloaded zip
            ''' survives an undo.
            ''' </summary>
            Public Property KeepDownloadedFile As Boolean
            ''' <summary>
            ''' True for a fresh install. It makes unZipFile, MoveFiles and ExecuteCHK undo with
            ''' BackStepInstallProcessError, which has no file backup to restore, instead of the
            ''' full Rollback chain.
            ''' </summary>
            Public Property ProcessToPerform As Boolean
            ''' <summary>
            ''' Starts at 0 for each instance. DiskSpace either adds to it per project or replaces
            ''' it with a single value.
            ''' </summary>
            Public Property backupSize As Double
            ''' <summary>
            ''' Names of the files and folders that MoveFiles has placed in MainPath.
            ''' RollBackToPreviousStep moves exactly these back into the uncompressed folder.
            ''' </summary>
            Private ProccessList As List(Of String) = New List(Of String)
            ''' <summary>
            ''' Because _RetryCount starts equal to RetrySteps, DownloadVersion always builds its
            ''' first-attempt message.
            ''' </summary>
            Private Const RetrySteps As Int32 = 1
            Private _RetryCount As Int32 = RetrySteps
            Private MovedFilesNames As List(Of String) = New List(Of String)
            ''' <summary>
            ''' Cleared at the start of both rollback routines.
            ''' </summary>
            Private backupCompleted As Boolean = False
            ''' <summary>
            ''' Checked at the start of KillProcess and of each later step. When it is True, the
            ''' step throws strProcessCancelled and unwinds through its rollback.
            ''' </summary>
            Private CancellationPending As Boolean = False

            ''' <summary>
            ''' Blocks DownloadVersion until the WebClient completion handler sets it. It is set and
            ''' never reset, so one instance can wait for only one download; a second
            ''' DownloadVersion on the same object would return from Wait at once.
            ''' </summary>
            Private eventWaitHandleFinish As ManualResetEventSlim = New ManualResetEventSlim(False)

            ''' <summary>
            ''' Aggregate readiness of the requirement checks. CheckConnection sets it directly, and
            ''' each later check can only turn it from True to False, because IIf(AvaiableDisk, x,
            ''' AvaiableDisk) equals AvaiableDisk And x.
            ''' </summary>
            Private AvaiableDisk As Boolean
            ''' <summary>
            ''' Created by Initialize. Every file step dereferences it, so running a step before
            ''' Initialize throws a NullReferenceException, which the step reports as its own error.
            ''' </summary>
            Private PathFiles As CLS_PathFiles

            Private request As Net.WebClient

#End Region

#Region "Verify System Pre-requeriments"

            ''' <summary>
            ''' Runs only the connection check. The disk, space, permission and dependency checks
            ''' must be called separately.
            ''' </summary>
            Public Sub StartVerify()
                Me.CheckConnection()
            End Sub


            ''' <summary>
            ''' All five verify functions follow one pattern: report the step as _Waiting, test,
            ''' report _Completed or _Error, and return True. The Boolean therefore means that the
            ''' check ran, not that it passed. False comes only from an exception, and callers such
            ''' as VerifyRequirement stop only then. The pass or fail outcome travels through the
            ''' callback event and AvaiableDisk.
            ''' </summary>
            Public Function CheckConnection() As Boolean
                Dim requirementProcess As New StatusVerifyStep

                Try
                    requirementProcess.CurrentStep = VerifySteps.Connection
                    requirementProcess.Status = StatusStepType._Waiting
                    requirementProcess.Message = check_internet_connection_PCL


                    SetRequirementStatus(requirementProcess)

                    Dim strMessage As String = String.Empty


                    ' An unreachable network does not throw; it only selects the error message and
                    ' status below.
                    Dim ConnectionOK As Boolean = CLS_ProductsProcess.IsConectedToInternet

                    strMessage = IIf(ConnectionOK, check_internet_connection_PCL_OK, check_internet_connection_PCL_ERROR)

                    ' Plain assignment, unlike the later checks, so this check must run first to
                    ' start the AvaiableDisk chain.
                    AvaiableDisk = ConnectionOK

                    requirementProcess.Status = If(ConnectionOK, StatusStepType._Completed, StatusStepType._Error)
                    requirementProcess.Message = strMessage

                    SetRequirementStatus(requirementProcess)

                    Return True
                Catch ex As Exception
                    requirementProcess.CurrentStep = VerifySteps.Connection
                    requirementProcess.Message = String.Format(internal_error_check_ist_connection_PCL, ex.Message)
                    requirementProcess.Status = StatusStepType._Error
                    SetRequirementStatus(requirementProcess)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Tests write access to the application folder by reading its ACL and then creating
            ''' and deleting an empty file with a random name. Any exception in that probe counts as
            ''' no permission. blnIsRunAsAdmin only means that the folder is writable; the process's
            ''' elevation is not examined.
            ''' </summary>
            Public Function DiskPermission() As Boolean
                Dim requirementProcess As New StatusVerifyStep

                Try
                    requirementProcess.CurrentStep = VerifySteps.PermissionFolder
                    requirementProcess.Status = StatusStepType._Waiting
                    requirementProcess.Message = check_Disk_Permission_PCL

                    SetRequirementStatus(requirementProcess)

                    Dim blnIsRunAsAdmin As Boolean = False

                    Try
                        ' GetAccessControl throws when the folder's ACL cannot be read, which also
                        ' lands in the no-permission branch.
                        Directory.GetAccessControl(Application.StartupPath())
                        ' A random name avoids clashing with any installed file, and the file is
                        ' removed straight away.
                        Dim testFile As String = Path.Combine(Application.StartupPath(), Path.GetRandomFileName())
                        File.WriteAllText(testFile, String.Empty)
                        File.Delete(testFile)
                        blnIsRunAsAdmin = True
                    Catch
                        blnIsRunAsAdmin = False
                    End Try

                    ' The success text is the shared OK message that the other checks also use.
                    Dim strMessage As String = IIf(blnIsRunAsAdmin, check_internet_connection_PCL_OK, check_Disk_Permission_PCL_ERROR)
                    ' Example: AvaiableDisk True with a failed probe gives False; an AvaiableDisk
                    ' that is already False stays False whatever the probe found.
                    AvaiableDisk = IIf(AvaiableDisk, blnIsRunAsAdmin, AvaiableDisk)

                    requirementProcess.Status = If(blnIsRunAsAdmin, StatusStepType._Completed, StatusStepType._Error)
                    requirementProcess.Message = strMessage

                    SetRequirementStatus(requirementProcess)

                    Return True
                Catch ex As Exception
                    requirementProcess.CurrentStep = VerifySteps.PermissionFolder
                    requirementProcess.Message = String.Format(internal_error_check_ist_connection_PCL, ex.Message)
                    requirementProcess.Status = StatusStepType._Error
                    SetRequirementStatus(requirementProcess)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Estimates the space a database backup needs and compares it with the free space on
            ''' the drive that holds the application. With a non-empty project list, only projects
            ''' with DoBackup add their size, after the global CONFIG is switched to each project's
            ''' connection settings. Otherwise a single CheckSizeBackupDB call sets the size,
            ''' against whatever CONFIG is current.
            ''' </summary>
            Public Function DiskSpace(Optional ProjectList As List(Of CLS_ProjectInfo) = Nothing) As Boolean
                Dim requirementProcess As New StatusVerifyStep

                Try
                    requirementProcess.CurrentStep = VerifySteps.AvaliableSpace
                    requirementProcess.Status = StatusStepType._Waiting
                    requirementProcess.Message = verify_DiskSpace_PCL


                    SetRequirementStatus(requirementProcess)
                    If ProjectList IsNot Nothing Then
                        If ProjectList.Count > 0 Then
                            Dim Project As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                            For Each projectItem As CLS_ProjectInfo In ProjectList
                                ' The global configuration is replaced for every project and is
                                ' left pointing at the last project in the list after the loop.
                                LORVAVEX.EVRERA.GLOBAL.CONFIG = Project.GetConnectionStringsObject(projectItem)
                                If projectItem.DoBackup Then
                                    ' Adds to any earlier value held by this instance, whereas the
                                    ' two other branches overwrite it.
                                    backupSize = backupSize + CLS_ProductsProcess.CheckSizeBackupDB()
                                End If
                            Next
                        Else
                            backupSize = CLS_ProductsProcess.CheckSizeBackupDB()
                        End If
                    Else
                        backupSize = CLS_ProductsProcess.CheckSizeBackupDB()
                    End If

                    ' Takes the first character of the startup path as the drive name. A UNC path
                    ' starts with a backslash, for which the DriveInfo constructor throws, and the
                    ' catch then reports an error.
                    Dim Drive = Application.StartupPath.Substring(0, 1)
                    Dim driveInfo As New IO.DriveInfo(Drive)
                    Dim avaiableDiskSpace As Boolean = False
                    Dim strMessage As String = String.Empty


                    ' When the drive is not ready, avaiableDiskSpace stays False and the step
                    ' reports _Error.
                    If driveInfo.IsReady Then
                        ' Free bytes divided by 1 GiB, then converted to Long by rounding to the
                        ' nearest whole number, with ties going to even. Example: 1.4 GiB free
                        ' gives 1, which fails the > 1 test; 1.6 GiB gives 2 and passes. About 1.5
                        ' GiB free is therefore the practical minimum.
                        Dim space As Long = driveInfo.AvailableFreeSpace / (1024 * 1024 * 1024)
                        If space > 1 Then
                            avaiableDiskSpace = True
                        Else
                            strMessage = disk_error_avaiableSpce_PCL
                        End If
                        ' backupSize is compared with the whole-gigabyte figure as it stands. A
                        ' shortage blocks the check only for a LocalDB server. For other servers
                        ' avaiableDiskSpace keeps the result of the 1 GiB test and only the
                        ' message changes to a warning, so the step can report _Completed with
                        ' warning text.
                        If space < backupSize Then
                            If CLS_ProductsProcess.IsLocalDB() Then
                                avaiableDiskSpace = False
                                strMessage = String.Format(warning_localdb_avaiableSpace_PCL, backupSize)
                            Else
                                strMessage = String.Format(warning_backup_avaiableSpace_PCL, backupSize)
                            End If
                        End If
                    End If

                    AvaiableDisk = IIf(AvaiableDisk, avaiableDiskSpace, AvaiableDisk)

                    requirementProcess.Status = If(avaiableDiskSpace, StatusStepType._Completed, StatusStepType._Error)
                    ' An empty message means the check passed with no warning, and the shared OK
                    ' text is shown.
                    requirementProcess.Message = If(String.IsNullOrEmpty(strMessage), check_internet_connection_PCL_OK, strMessage)

                    SetRequirementStatus(requirementProcess)

                    Return True
                Catch ex As Exception
                    requirementProcess.CurrentStep = VerifySteps.AvaliableSpace
                    requirementProcess.Message = String.Format(internal_error_check_ist_connection_PCL, ex.Message)
                    requirementProcess.Status = StatusStepType._Error
                    SetRequirementStatus(requirementProcess)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' For each project with DoBackup, checks whether a database backup is permitted and
            ''' stores the answer on the project; projects with DoBackup False count as permitted.
            ''' The loop stops at the first project without permission, so later projects keep their
            ''' earlier BackupPermission value and the reported outcome is that first failure.
            ''' Without a list, one check runs against the current global CONFIG.
            ''' </summary>
            Public Function BackupPermission(Optional ProjectList As List(Of CLS_ProjectInfo) = Nothing) As Boolean
                Dim requirementProcess As New StatusVerifyStep

                Try
                    requirementProcess.CurrentStep = VerifySteps.BackupPermission
                    requirementProcess.Status = StatusStepType._Waiting
                    requirementProcess.Message = backup_permission_verify

                    SetRequirementStatus(requirementProcess)


                    Dim permission As Boolean
                    Dim ProjectItem As CLS_ProjectInfo
                    Dim strMessage As String = String.Empty
                    If ProjectList IsNot Nothing AndAlso ProjectList.Count > 0 Then
                        Dim Project As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        For Each ProjectItem In ProjectList
                            ' CONFIG is switched to this project before its check, in the same way
                            ' as in DiskSpace.
                            LORVAVEX.EVRERA.GLOBAL.CONFIG = Project.GetConnectionStringsObject(ProjectItem)
                            If ProjectItem.DoBackup Then
                                permission = CLS_ProductsProcess.HasBackupPermission()
                            Else
                                permission = True
                            End If
                            ' UpdateSatellite(ProjectInfo) later reads this flag and skips the
                            ' whole project when it is False.
                            ProjectItem.BackupPermission = permission
                            If Not ProjectItem.BackupPermission Then
                                Exit For
                            End If
                        Next

                    Else
                        permission = CLS_ProductsProcess.HasBackupPermission()

                    End If

                    strMessage = IIf(permission, check_internet_connection_PCL_OK, backup_permission_error)

                    AvaiableDisk = IIf(AvaiableDisk, permission, AvaiableDisk)

                    requirementProcess.Status = If(permission, StatusStepType._Completed, StatusStepType._Error)
                    requirementProcess.Message = strMessage

                    SetRequirementStatus(requirementProcess)

                    Return True
                Catch ex As Exception
                    requirementProcess.CurrentStep = VerifySteps.BackupPermission
                    requirementProcess.Message = String.Format(internal_error_check_ist_connection_PCL, ex.Message)
                    requirementProcess.Status = StatusStepType._Error
                    SetRequirementStatus(requirementProcess)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Fetches the installation record for the given satellite and version into
            ''' InstalacionInfo. It then checks each DependenceSatellite rule against the satellites
            ''' registered locally. If either argument is Nothing, IsOk stays at its default False
            ''' and an error status is reported with an empty message. When several dependencies are
            ''' missing, the message and ProductName name the last one.
            ''' </summary>
            Public Function CheckRulesDependencia(SatelliteName As String, NewVersion As String) As Boolean
                Dim requirementProcess As New StatusVerifyStep
                Dim IsOk As Boolean
                Try
                    requirementProcess.CurrentStep = VerifySteps.Dependence
                    requirementProcess.Status = StatusStepType._Waiting
                    requirementProcess.Message = verifyDependencies
                    SetRequirementStatus(requirementProcess)

                    Dim strMessage As String = String.Empty
                    Dim productVersionName As String = String.Empty
                    Dim productName As String = String.Empty
                    If SatelliteName IsNot Nothing Then
                        If NewVersion IsNot Nothing Then
                            ' Overwrites InstalacionInfo as a side effect. A Nothing record, or a
                            ' record without rules, leaves IsOk True.
                            Me.InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)
                            IsOk = True
                            productVersionName = verifySatellite
                            If Me.InstalacionInfo IsNot Nothing Then
                                If Me.InstalacionInfo.Reglas IsNot Nothing Then
                                    If InstalacionInfo.Reglas.Any(Function(a) a.Accion = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.EnumActionType.DependenceSatellite) Then
                                        ' The satellite list is fetched once, and only when at
                                        ' least one dependency rule exists.
                                        Dim ListaSatelites As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo) = New CLS_SatelliteBAL().GetSatellites()
                                        For index = 0 To InstalacionInfo.Reglas.Length - 1
                                            ' Rules with an empty parameter are ignored rather
                                            ' than treated as missing.
                                            If InstalacionInfo.Reglas(index).Accion = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.EnumActionType.DependenceSatellite AndAlso Not String.IsNullOrEmpty(InstalacionInfo.Reglas(index).Parametros) Then
                                                ' Only the rule parameter is trimmed, and both sides
                                                ' are upper-cased. Example: a parameter of " pay "
                                                ' matches a ProgramCode of "PAY" or "Pay".
                                                If ListaSatelites.Find(Function(a) a.ProgramCode.ToUpper = InstalacionInfo.Reglas(index).Parametros.ToUpper.Trim) Is Nothing Then
                                                    IsOk = False
                                                    productVersionName = String.Format(verifyDependenciesOf, SatelliteName, InstalacionInfo.Reglas(index).Parametros.Trim(), SHORT_NOMBRE_ENTIDAD)
                                                    productName = InstalacionInfo.Reglas(index).Parametros.Trim()
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If

                    strMessage = IIf(IsOk, productVersionName, productVersionName)

                    ' Chains the dependency result into AvaiableDisk in the same way as the other
                    ' checks.
                    AvaiableDisk = IIf(AvaiableDisk, IsOk, AvaiableDisk)

                    Dim Process = New CLS_SatelliteInstaller.CLS_Processes()


                    requirementProcess.Status = If(IsOk, StatusStepType._Completed, StatusStepType._Error)
                    requirementProcess.Message = strMessage
                    requirementProcess.ProductName = productName


                    SetRequirementStatus(requirementProcess)

                    Return True
                Catch ex As Exception
                    requirementProcess.CurrentStep = VerifySteps.Dependence
                    requirementProcess.Message = String.Format(internal_error_check_ist_connection_PCL, ex.Message)
                    requirementProcess.Status = StatusStepType._Error
                    SetRequirementStatus(requirementProcess)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Installs a missing dependency interactively. It finds the product by exact name in
            ''' the project's server product list, shows the installation form modally, and on
            ''' success registers the satellite and reloads a download control. NameForm is
            ''' late-bound and must expose OnLoad and DisableBottom. It returns the form's Result. A
            ''' missing product gives False without touching NameForm, Nothing arguments reach the
            ''' end of the function and yield False, and exceptions are reported as a Dependence
            ''' error.
            ''' </summary>
            Public Function InstallDependency(ByVal ProyectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo, ByVal NameProduct As String, ByVal NameForm As Object, ByVal processToPerform As Boolean) As Boolean

                Dim requirementProcess As New StatusVerifyStep

                Try
                    If ProyectInfo IsNot Nothing AndAlso NameProduct IsNot Nothing Then
                        Dim productBAL As New CLS_ProductsProcess
                        Dim ListaProductos As List(Of CLS_ProductoSatelliteInfo) = CLS_ProductsProcess.GetProducts(ProyectInfo)
                        Dim product As CLS_ProductoSatelliteInfo = ListaProductos.Find(Function(a) a.Name = NameProduct)
                        Dim Result As Boolean = False

                        If product IsNot Nothing Then

                            ' Using disposes the form after ShowDialog returns, which is why
                            ' Result is read inside the block.
                            Using InstallProduct As New LORVAVEX.MINETRA.WinForms.Chk_Net.Forms.xCNC270010 With {.SatelliteName = product.Name, .SatelliteVersion = product.Version, .ProyectName = ProyectInfo}
                                InstallProduct.NameForm = InstallProduct
                                InstallProduct.EnableForm = True
                                InstallProduct.ShowDialog()
                                Result = InstallProduct.Result
                            End Using

                            If Result Then
                                Dim SatelliteBal As New CLS_SatelliteBAL
                                ' Records the product and the version that the server listed for
                                ' it, not a version reported by the form.
                                SatelliteBal.RegisterSatellite(product.Name, product.Version)

                                Dim DownloadSatellite = New DownloadSatellitesXtraUserControl()
                                DownloadSatellite.LoadData()
                            End If

                            NameForm.OnLoad()

                            ' Replaces this instance's CallBack, so status events from later calls
                            ' on this object go through the new callback object. DisableBottom
                            ' then runs on a newly created thread.
                            Me.CallBack = New CLS_BackgroundCallBack
                            Me.CallBack.RunMethod(New Thread(Sub() NameForm.DisableBottom()))
                        End If
                        Return Result
                    End If
                Catch ex As Exception
                    requirementProcess.CurrentStep = VerifySteps.Dependence
                    requirementProcess.Message = String.Format(internal_error_InstallDependency, ex.Message)
                    requirementProcess.Status = StatusStepType._Error
                    SetRequirementStatus(requirementProcess)
                    Return False
                End Try
            End Function

#End Region

#Region "Download Steps"


            ''' <summary>
            ''' First pipeline step. It checks internet access, fetches the installation record for
            ''' SatelliteName and NewVersion into InstalacionInfo, and fires
            ''' SHOW_WARNING_PRODUCT_UPDATE when the record carries a bulletin. Progress goes 0, 40,
            ''' 80, 100. A missing record or an empty download URL fails the step, and nothing is
            ''' rolled back because nothing has changed yet. With CompleteInstall False, a
            ''' successful run reaches the end of the function without a Return and so yields False.
            ''' </summary>
            Public Function FindSatellite(CompleteInstall As Boolean) As Boolean
                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.SearchSatellite, .Status = StatusStepType._Waiting, .ProgressAmount = 0, .Message = checkigSatellite} 'StatusStep
                Try
                    SetProgressStatus(ProcessStep, msgCheckingPing)

                    If Not CLS_ProductsProcess.IsConectedToInternet() Then
                        Throw New Exception(msgError)
                    End If


                    ProcessStep.ProgressAmount = 40
                    SetProgressStatus(ProcessStep)

                    ' Later steps rely on this record: DownloadVersion uses its URL, and
                    ' ExecuteCHK and UpdateDLLsFile use its rules and file list.
                    Me.InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)

                    ProcessStep.ProgressAmount = 80
                    SetProgressStatus(ProcessStep)

                    If Me.InstalacionInfo Is Nothing OrElse String.IsNullOrEmpty(Me.InstalacionInfo.URLDescarga) Then
                        Throw New Exception(excepMsgInstallationRefNotFound)

                    End If

                    If Not String.IsNullOrEmpty(Me.InstalacionInfo.Boletin) Then
                        ' StrValue carries the satellite name, MssgGral the bulletin text, and
                        ' BoolValue whether a bulletin link exists for the UI to offer.
                        CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = SHOW_WARNING_PRODUCT_UPDATE, .StrValue = SatelliteName, .MssgGral = String.Format(gralUpdateMessage, SHORT_NOMBRE_ENTIDAD, Me.InstalacionInfo.Boletin), .BoolValue = Not String.IsNullOrEmpty(Me.InstalacionInfo.URLBoletin)})
                    End If

                    ProcessStep.Status = StatusStepType._Completed
                    ProcessStep.ProgressAmount = 100
                    ProcessStep.Message = checkigSatelliteDone
                    SetProgressStatus(ProcessStep, checkigSatelliteDone)

                    If CompleteInstall Then Return True


                Catch ex As Exception
                    ProcessStep.Status = StatusStepType._Error
                    ProcessStep.Message = String.Format(internal_error_found_message, ex.Message)
                    SetProgressStatus(ProcessStep, ProcessStep.Message)

                    Return False
                End Try

            End Function

            ''' <summary>
            ''' Downloads the package zip into the download folder, or reuses a non-empty zip
            ''' already there from an earlier run, then checks that the file opens as a zip archive.
            ''' A valid archive completes the step. An invalid archive, or any exception, returns
            ''' the result of the parameterless Rollback overload.
            ''' </summary>
            Public Function DownloadVersion() As Boolean
                Try
                    Dim ProcessStep As New StatusStep
                    ProcessStep.CurrentStep = StepTypeUpdate.DownloadSatellite
                    ProcessStep.Status = StatusStepType._Processing
                    ProcessStep.ProgressAmount = 0
                    ProcessStep.Message = String.Empty

                    Dim strMessage As String = If(_RetryCount = RetrySteps, "Downloading Satellite" & " - " & "Downloading Satellite", String.Format("Downloading Satellite " & "Retry", _RetryCount))
                    ProcessStep.Message = strMessage

                    SetProgressStatus(ProcessStep, "Checking Process")

                    ' The download folder lives under the user's AppData, so it may not exist on
                    ' the first run.
                    If Not Directory.Exists(PathFiles.DownloadFullFolderName) Then
                        Directory.CreateDirectory(PathFiles.DownloadFullFolderName)
                    End If

                    Dim ReadZip As Boolean = False

                    ' The file name contains SatelliteName and NewVersion, so a non-empty file of
                    ' that name is reused as the download of this exact version. It is still
                    ' validated at ExitMethod.
                    If File.Exists(PathFiles.DownloadFullFileName) Then
                        Dim fileInfo = New FileInfo(PathFiles.DownloadFullFileName)
                        If fileInfo.Length > 0 Then
                            ReadZip = True
                            GoTo ExitMethod
                        End If

                    End If

                    ' Only an empty leftover reaches this point. It is removed so that
                    ' DownloadFileAsync starts from nothing.
                    If File.Exists(PathFiles.DownloadFullFileName) Then
                        File.Delete(PathFiles.DownloadFullFileName)
                    End If

                    ' A new WebClient is created for each call. Its progress events feed
                    ' ws_DownloadProgressChanged, and its completion event releases
                    ' eventWaitHandleFinish.
                    Dim ws As New Net.WebClient

                    AddHandler ws.DownloadProgressChanged, AddressOf ws_DownloadProgressChanged
                    AddHandler ws.DownloadFileCompleted, AddressOf ws_DownloadFileCompleted
                    ws.Credentials = New Net.NetworkCredential("repository", "<REPOSITORY_PASSWORD>")
                    ws.DownloadFileAsync(New Uri(InstalacionInfo.URLDescarga), PathFiles.DownloadFullFileName)

                    ' The completion handler sets the event without looking at errors or
                    ' cancellation, so the archive test below, not the download result, decides
                    ' whether the step succeeded.
                    eventWaitHandleFinish.Wait()


ExitMethod:

                    Try
                        ' Reading the archive parses its directory. A truncated or non-zip file
                        ' throws and sets ReadZip False. Nothing is extracted here.
                        Using zipFile As ZipFile = ZipFile.Read(PathFiles.DownloadFullFileName)

                        End Using
                        ReadZip = True

                    Catch
                        ReadZip = False

                    End Try

                    If ReadZip Then
                        ProcessStep.Status = StatusStepType._Completed
                        ProcessStep.ProgressAmount = 100
                        ProcessStep.Message = msgDwonloadCompleted
                        SetProgressStatus(ProcessStep, ProcessStep.Message)
                        Return True
                    End If

                    Return Rollback()

                Catch
                    Return Rollback()
                End Try
            End Function

            ''' <summary>
            ''' Forwards the WebClient percentage from 0 to 100 as DownloadSatellite progress
            ''' without a message, so nothing is logged per event. Errors are only written to the
            ''' console, so a reporting failure cannot break the download.
            ''' </summary>
            Private Sub ws_DownloadProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs)
                Try
                    Dim ProcessStep As New StatusStep
                    ProcessStep.CurrentStep = StepTypeUpdate.DownloadSatellite
                    ProcessStep.Status = StatusStepType._Processing
                    ProcessStep.ProgressAmount = e.ProgressPercentage
                    ProcessStep.Message = Nothing
                    SetProgressStatus(ProcessStep)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Sub

            ''' <summary>
            ''' Releases the wait in DownloadVersion. The event arguments, including any error, are
            ''' not inspected.
            ''' </summary>
            Private Sub ws_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
                eventWaitHandleFinish.Set()
            End Sub

            ''' <summary>
            ''' Finds running copies of this satellite that were started from the application folder
            ''' and, after the user confirms with OK, kills each one and waits for it to exit.
            ''' Cancel aborts the step with strInstallationCancel. On any failure the rollback only
            ''' clears the download and search displays, since nothing on disk has changed yet.
            ''' </summary>
            Public Function KillProcess() As Boolean
                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.KillProcess, .Status = StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty} 'StatusStep


                Try
                    SetProgressStatus(ProcessStep, Checking_Satellite_Process)

                    If CancellationPending Then
                        Throw New Exception(strProcessCancelled)
                    End If

                    Dim ListOpenProcess As List(Of Process) = GetProcess()

                    If ListOpenProcess IsNot Nothing AndAlso ListOpenProcess.Count > 0 Then
                        Dim strMessage As String = String.Format(Message_Satellite_InstallationProcess, SatelliteName, Environment.NewLine)
                        ' A single prompt covers every matching process, and OK ends all of them.
                        Dim result As DialogResult = MessageBox.Show(strMessage, ClosingFormMessageBoxTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                        If result = DialogResult.OK Then
                            For Each item As Process In ListOpenProcess
                                item.Kill()
                                ' Waiting without a timeout makes sure these processes have exited
                                ' before later steps copy or replace their files.
                                item.WaitForExit()
                            Next
                        Else
                            Throw New Exception(strInstallationCancel)

                        End If
                    End If
                    ProcessStep.Status = StatusStepType._Completed
                    ProcessStep.ProgressAmount = 100
                    ProcessStep.Message = Message_StepKillProcess_Done
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Return True
                Catch ex As Exception
                    ProcessStep.Status = StatusStepType._Error
                    ProcessStep.Message = String.Format(internal_error_found_message, ex.Message)
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Call Rollback(StepTypeUpdate.KillProcess)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Returns the processes whose name equals SatelliteName and whose main module is
            ''' MainPath\SatelliteName.exe. Paths are compared case-insensitively after full-path
            ''' normalisation, so copies of the same program in other folders are left running. Any
            ''' error while listing processes is rewrapped with internal_error_search_program.
            ''' </summary>
            Private Function GetProcess() As List(Of Process)
                Dim result As New List(Of Process)
                Try
                    Dim listProcess As Process() = Process.GetProcessesByName(SatelliteName, Environment.MachineName)
                    If listProcess IsNot Nothing AndAlso listProcess.Length > 0 Then
                        Dim fullProductPath As String = Path.GetFullPath(Path.Combine(PathFiles.MainPath, String.Format("{0}.exe", SatelliteName)))
                        For Each proceso As Process In listProcess
                            Dim PathProccessObject As String
                            Try
                                ' MainModule throws for processes this one cannot inspect, for
                                ' example because of access rights or because the process has just
                                ' exited. Those processes are skipped.
                                PathProccessObject = Path.GetFullPath(proceso.MainModule.FileName)
                            Catch
                                Continue For
                            End Try

                            If PathProccessObject.Equals(fullProductPath, StringComparison.OrdinalIgnoreCase) Then
                                result.Add(proceso)

                            End If
                        Next
                    End If
                Catch ex As Exception
                    Throw New Exception(String.Format(internal_error_search_program, ex.Message))
                End Try

                Return result
            End Function

            ''' <summary>
            ''' Copies into Versions\Backup\&lt;satellite&gt; only those top-level files in the
            ''' application folder whose names appear in the old version's file list from the
            ''' server. With no record, or a record without files, nothing is copied and the step
            ''' still completes. Progress rises evenly per file.
            ''' </summary>
            Public Function BackCurrentVersion() As Boolean
                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.BackupFiles, .Status = StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty} 'StatusStep
                Try
                    SetProgressStatus(ProcessStep, copyingFilesProcess)

                    If CancellationPending Then
                        Throw New Exception(strProcessCancelled)
                    End If


                    If Not Directory.Exists(PathFiles.BackupSatelliteFullFolderName) Then
                        Directory.CreateDirectory(PathFiles.BackupSatelliteFullFolderName)
                    End If

                    Dim MainDirectory As DirectoryInfo = New DirectoryInfo(PathFiles.MainPath)
                    Dim files As FileInfo() = MainDirectory.GetFiles()
                    ' The old version's record is used, not the new one, so files added by the new
                    ' version are not part of the backup.
                    Dim CurrentDllInfo As CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, OldVersion)
                    Dim filesCopied As List(Of FileInfo) = New List(Of FileInfo)
                    If CurrentDllInfo IsNot Nothing Then
                        If CurrentDllInfo.Archivos IsNot Nothing AndAlso CurrentDllInfo.Archivos.Length > 0 Then
                            For i As Integer = 0 To files.Length - 1
                                Dim CurrentFile As FileInfo = files(i)
                                ' The match is case-insensitive and compares file names only, so
                                ' subfolders of the application folder are never backed up.
                                Dim CurrentArchivoInfo = CurrentDllInfo.Archivos.Where(Function(a) a.Nombre.Equals(CurrentFile.Name, StringComparison.OrdinalIgnoreCase)).ToArray()
                                If CurrentArchivoInfo IsNot Nothing AndAlso CurrentArchivoInfo.Length > 0 Then
                                    filesCopied.Add(CurrentFile)
                                End If
                            Next
                        End If
                    End If

                    ' Math.Max prevents a division by zero for an empty list. Example: three files
                    ' give steps of 33.33, reported as 33, 67 and 100.
                    Dim ProssStepSize As Double = 100 / Math.Max(1, filesCopied.Count)
                    ' Declared as Object, so += is late-bound Double arithmetic. Math.Round and
                    ' then Int32.Parse convert the value through its string form.
                    Dim Progress As Object = 0

                    For Each file As FileInfo In filesCopied
                        CopyFile(file.FullName, PathFiles.BackupSatelliteFullFolderName)
                        Progress += ProssStepSize
                        ProcessStep.Status = StatusStepType._Processing
                        ProcessStep.ProgressAmount = Int32.Parse(Math.Round(Progress))
                        ProcessStep.Message = String.Format(Message_backup_file_process, file.Name)
                        SetProgressStatus(ProcessStep)
                    Next

                    ProcessStep.Status = StatusStepType._Completed
                    ProcessStep.ProgressAmount = 100
                    ProcessStep.Message = Message_backup_file_done
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Return True
                Catch ex As Exception
                    ProcessStep.Status = StatusStepType._Error
                    ProcessStep.Message = String.Format(internal_error_found_message, ex.Message)
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Call Rollback(StepTypeUpdate.BackupFiles)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Copies a file into a directory, creating the directory when needed and replacing any
            ''' file of the same name. A missing source or an empty destination does nothing.
            ''' Copying a file onto itself is skipped by the case-insensitive path comparison.
            ''' </summary>
            Private Sub CopyFile(filepath As String, DirectoryDestination As String)
                If Not String.IsNullOrEmpty(DirectoryDestination) AndAlso File.Exists(filepath) Then
                    Dim sourceFile As FileInfo = New FileInfo(filepath)
                    If Not Directory.Exists(DirectoryDestination) Then
                        Directory.CreateDirectory(DirectoryDestination)
                    End If
                    ' DestinationFile is typed Object, so the String.Compare and File calls below
                    ' bind late to their String overloads.
                    Dim DestinationFile As Object = Path.Combine(DirectoryDestination, sourceFile.Name)

                    If String.Compare(filepath, DestinationFile, True) <> 0 Then
                        If File.Exists(DestinationFile) Then
                            File.Delete(DestinationFile)
                        End If
                        File.Copy(filepath, DestinationFile)
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Moves a file into a directory and returns True when it did. When either flag is set,
            ''' the destination file is deleted first so the move replaces it; MoveFiles always
            ''' passes CreateDirectoryIfEmpty True. A missing source, an empty directory argument or
            ''' a source already at the destination reaches the end of the function and yields
            ''' False.
            ''' </summary>
            Private Function MoveFile(filepath As String, DirectoryDestination As String, CreateDirectoryIfEmpty As Boolean, DeleteFileFromOrigin As Boolean) As Boolean
                If Not String.IsNullOrEmpty(DirectoryDestination) AndAlso File.Exists(filepath) Then
                    Dim sourceFile As Object = New FileInfo(filepath)
                    If Not Directory.Exists(DirectoryDestination) Then
                        Directory.CreateDirectory(DirectoryDestination)
                    End If
                    Dim DestinationFile As String = Path.Combine(DirectoryDestination, CStr(sourceFile.Name))

                    If String.Compare(filepath, DestinationFile, True) <> 0 Then
                        If DeleteFileFromOrigin OrElse CreateDirectoryIfEmpty Then
                            ' File.Delete raises no error when the file does not exist, so a first
                            ' install passes through here. A locked destination file makes it
                            ' throw, which fails MoveFiles.
                            File.Delete(DestinationFile)
                        End If
                        ' With neither flag set, an existing destination is kept, the move is
                        ' refused, and False is returned.
                        If Not File.Exists(DestinationFile) Then
                            File.Move(filepath, DestinationFile)
                            Return True
                        Else
                            ' If the destination still exists at this point, the source is also
                            ' deleted when CreateDirectoryIfEmpty is set.
                            If CreateDirectoryIfEmpty Then
                                File.Delete(filepath)
                            End If
                            Return False
                        End If
                    End If
                End If
            End Function

            ''' <summary>
            ''' Zips the satellite backup folder into Versions\Backup\&lt;satellite&gt;_&lt;old
            ''' version&gt;.zip, or into a time-stamped name built by msgZipFileNameFormat when that
            ''' zip already exists, and then deletes the folder. If the chosen name also exists, no
            ''' zip is written and the folder is kept. DeleteUnzipDirectory later restores from the
            ''' newest zip whose name starts with the base name, so every backup zip must keep that
            ''' prefix.
            ''' </summary>
            Public Function CompressBackupFiles() As Boolean
                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.CompressFiles, .Status = StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty} 'StatusStep


                Try
                    SetProgressStatus(ProcessStep, msgCompressingFiles)

                    If CancellationPending Then
                        Throw New Exception(strProcessCancelled)
                    End If

                    Dim ZipfilePath As String = PathFiles.BackupFullFileName
                    If File.Exists(PathFiles.BackupFullFileName) Then
                        ' The time stamp has the form dd-MM-yy_HH_mm_ss, so two backups of the
                        ' same version within one second would produce the same name.
                        ZipfilePath = String.Format(msgZipFileNameFormat, PathFiles.BackupFullFileName.Replace(".zip", String.Empty), Date.Now.ToString("dd-MM-yy_HH_mm_ss"))
                    End If

                    If Not File.Exists(ZipfilePath) Then
                        Using zipFile As ZipFile = New ZipFile()
                            AddHandler zipFile.SaveProgress, AddressOf zipFile_SaveProgress
                            ' AddDirectory places the folder's contents at the root of the
                            ' archive, so extracting it back into the same folder restores the
                            ' original layout.
                            zipFile.AddDirectory(PathFiles.BackupSatelliteFullFolderName)
                            zipFile.Save(ZipfilePath)

                        End Using
                        ' A failure to delete the folder is only written to the console, and the
                        ' step still completes.
                        Try
                            Dim MainDirectory As DirectoryInfo = New DirectoryInfo(PathFiles.BackupSatelliteFullFolderName)
                            MainDirectory.Delete(True)
                        Catch ex As Exception
                            Console.WriteLine(ex.Message)
                        End Try
                    End If

                    ProcessStep.Status = StatusStepType._Completed
                    ProcessStep.ProgressAmount = 100
                    ProcessStep.Message = Message_StepCompressFiles_Done
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Return True
                Catch ex As Exception
                    ProcessStep.Status = StatusStepType._Error
                    ProcessStep.Message = String.Format(internal_error_found_message, ex.Message)
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Call Rollback(StepTypeUpdate.CompressFiles)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Reports progress after each entry is written. The percentage is
            ''' EntriesSaved*100/EntriesTotal, a Double that is rounded to the nearest whole number,
            ''' ties to even, when assigned to Integer. Example: 3 of 8 entries gives 37.5, reported
            ''' as 38.
            ''' </summary>
            Private Sub zipFile_SaveProgress(sender As Object, e As SaveProgressEventArgs)
                If e.EventType = ZipProgressEventType.Saving_AfterWriteEntry Then
                    Dim CurrentProgress As Integer = (e.EntriesSaved * 100) / e.EntriesTotal

                    Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.CompressFiles, .Status = StatusStepType._Processing, .ProgressAmount = CurrentProgress, .Message = String.Format(msgCompressFileZipStatus, If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName))} 'StatusStep


                    SetProgressStatus(ProcessStep)
                End If
            End Sub

            ''' <summary>
            ''' With DoBackup True, it requires ProyectInfo, verifies the connections to the project
            ''' databases (reported at 10%), and backs the project up with its connection settings
            ''' (20%) when BackupCanBeDone accepts the server credentials and database names. If
            ''' BackupCanBeDone returns False, the backup is skipped without an error and the step
            ''' still completes. With DoBackup False, only the completion message changes, to
            ''' include the backup size in MB.
            ''' </summary>
            Public Function BackupDB(DoBackup As Boolean) As Boolean
                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.BackupDB, .Status = StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty} 'StatusStep

                Try
                    SetProgressStatus(ProcessStep, String.Format("Backup Databases" & "..."))

                    If CancellationPending Then
                        Throw New Exception(strProcessCancelled)
                    End If

                    If DoBackup Then

                        If ProyectInfo Is Nothing Then Throw New Exception(NOT_EXIST_PRJ_FOR_INSTALL)

                        Dim ProjectBll As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        Try
                            ProcessStep.ProgressAmount = 10
                            ProcessStep.Message = VerifyingProjectDatabases
                            SetProgressStatus(ProcessStep)
                            ' Any verification failure is replaced by the fixed ProjectVerifyError
                            ' message.
                            ProjectBll.VerifyConnectionToProjectDatabases(ProyectInfo)
                        Catch
                            Throw New Exception(ProjectVerifyError)
                        End Try

                        Dim ConfigInfo As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = ProjectBll.GetConnectionStringsObject(ProyectInfo)

                        If ProjectBll.BackupCanBeDone(ProyectInfo.PasswordServer, ProyectInfo.PasswordUser, ProyectInfo.PasswordPassword, ProyectInfo.EbookDatabase, ProyectInfo.PasswordDatabase, ProyectInfo.EstuderDatabase) Then
                            ProcessStep.ProgressAmount = 20
                            ProcessStep.Message = BackupDatabases
                            SetProgressStatus(ProcessStep)
                            ProjectBll.BackupProject(ConfigInfo)
                        End If
                    End If

                    ProcessStep.Status = StatusStepType._Completed
                    ProcessStep.ProgressAmount = 100
                    ProcessStep.Message = BackupDoneMessage
                    If Not DoBackup Then ProcessStep.Message = String.Format(BackupDoneMessage2, CLS_ProductsProcess.CheckSizeBackupDB_InMB())
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Return True
                Catch ex As Exception
                    ProcessStep.Status = StatusStepType._Error
                    ProcessStep.Message = String.Format(internal_error_found_message, ex.Message)
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    ' Rollback from BackupDB shares the CompressFiles stage, so a database failure
                    ' also restores the file backup.
                    Call Rollback(StepTypeUpdate.BackupDB)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Extracts the downloaded zip into the uncompressed folder inside the download folder,
            ''' overwriting files left there by an earlier run. A missing zip fails the step. On a
            ''' fresh install, failures undo with BackStepInstallProcessError; on an update they
            ''' undo with the full Rollback chain.
            ''' </summary>
            Public Function unZipFile() As Boolean
                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.UnzipSatellite, .Status = StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty} 'StatusStep

                Try
                    SetProgressStatus(ProcessStep, msgUnzipping)

                    If CancellationPending Then
                        Throw New Exception(strProcessCancelled)
                    End If

                    If Not File.Exists(PathFiles.DownloadFullFileName) Then
                        Throw New Exception(valFileNotFound)
                    End If
                    Using zipFile As ZipFile = ZipFile.Read(PathFiles.DownloadFullFileName)
                        AddHandler zipFile.ExtractProgress, AddressOf zipFile_ExtractProgress
                        zipFile.ExtractAll(PathFiles.UncompressedFullFolderName, ExtractExistingFileAction.OverwriteSilently)
                        zipFile.Dispose()
                    End Using

                    'Unzip the downloaded file
                    ProcessStep.Status = StatusStepType._Completed
                    ProcessStep.ProgressAmount = 100
                    ProcessStep.Message = Message_StepUnZipFile_Done
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Return True
                Catch ex As Exception
                    ProcessStep.Status = StatusStepType._Error
                    ProcessStep.Message = String.Format(internal_error_found_message, ex.Message)
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    If ProcessToPerform Then
                        Call BackStepInstallProcessError(StepTypeUpdate.UnzipSatellite)
                    Else
                        Call Rollback(StepTypeUpdate.UnzipSatellite)

                    End If
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Extraction progress per entry, computed and rounded as in zipFile_SaveProgress.
            ''' </summary>
            Private Sub zipFile_ExtractProgress(sender As Object, e As ExtractProgressEventArgs)
                If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then
                    Dim CurrentProgress As Integer = (e.EntriesExtracted * 100) / e.EntriesTotal

                    Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.UnzipSatellite, .Status = StatusStepType._Processing, .ProgressAmount = CurrentProgress, .Message = String.Format(msgUnzippiFileStatus, If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName))} ' StatusStep

                    SetProgressStatus(ProcessStep)
                End If
            End Sub

            ''' <summary>
            ''' Moves the extracted top-level files into the application folder, replacing existing
            ''' files. It then moves each extracted subfolder only when no folder of that name
            ''' exists there; existing folders are not merged, and the new copy stays in the
            ''' uncompressed folder. Every item actually placed is added to ProccessList for
            ''' rollback. The file pass and the folder pass each report progress from 0 to 100.
            ''' </summary>
            Public Function MoveFiles() As Boolean
                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.MoveFiles, .Status = StatusStepType._Processing, .ProgressAmount = 0, .Message = Message_StepMoveFiles} 'StatusStep
                Try
                    SetProgressStatus(ProcessStep, Message_StepMoveFiles)

                    If CancellationPending Then
                        Throw New Exception(strProcessCancelled)
                    End If

                    Dim DirectoryInfo As New DirectoryInfo(PathFiles.UncompressedFullFolderName)
                    Dim files As FileInfo() = DirectoryInfo.GetFiles()
                    Dim progressStepValue As Double = 100 / Math.Max(1, files.Count)
                    Dim currentProgresValue As Double = 0

                    For i As Integer = 0 To files.Length - 1
                        Dim CurrentFile As FileInfo = files(i)
                        ' A file named <satellite>.zip inside the package is not installed, though
                        ' it still advances the progress.
                        If Not CurrentFile.Name = String.Concat(SatelliteName, ".zip") Then

                            ' DeleteFileFromOrigin is True for .exe files, but
                            ' CreateDirectoryIfEmpty True already forces replacement, so
                            ' executables and other files are overwritten alike.
                            Dim IsCopied As Boolean = MoveFile(CurrentFile.FullName, PathFiles.MainPath, True, (CurrentFile.Extension = ".exe"))

                            If IsCopied Then
                                Me.ProccessList.Add(CurrentFile.Name)
                            End If
                        End If
                        currentProgresValue = currentProgresValue + progressStepValue
                        ProcessStep.Status = StatusStepType._Processing
                        ' ProgressAmount is an Integer, so the Double value is rounded on
                        ' assignment; four files report 25, 50, 75 and 100.
                        ProcessStep.ProgressAmount = currentProgresValue
                        ProcessStep.Message = String.Format(message_move_file, CurrentFile.Name)
                        SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Next

                    Dim directories = DirectoryInfo.GetDirectories()
                    progressStepValue = 100 / Math.Max(1, directories.Count)
                    currentProgresValue = 0

                    For Each currentDirectory As DirectoryInfo In directories
                        Dim destination As String = String.Concat(PathFiles.MainPath, "\", currentDirectory.Name)
                        If Not Directory.Exists(destination) Then
                            ' MoveDirectory moves the whole tree. The existence test above means
                            ' it never writes into an existing folder.
                            Microsoft.VisualBasic.FileIO.FileSystem.MoveDirectory(currentDirectory.FullName, destination)
                            Me.ProccessList.Add(currentDirectory.Name)
                        End If
                        currentProgresValue = currentProgresValue + progressStepValue
                        ProcessStep.Status = StatusStepType._Processing
                        ProcessStep.ProgressAmount = currentProgresValue
                        ProcessStep.Message = String.Format(message_move_file, currentDirectory.Name)
                        SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Next

                    ProcessStep.Status = StatusStepType._Completed
                    ProcessStep.ProgressAmount = 100
                    ProcessStep.Message = Message_StepMoveFiles_Done
                    SetProgressStatus(ProcessStep, ProcessStep.Message)

                    Return True
                Catch ex As Exception
                    ProcessStep.Status = StatusStepType._Error
                    ProcessStep.Message = String.Format(internal_error_found_message, ex.Message)
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    If ProcessToPerform Then
                        Call BackStepInstallProcessError(StepTypeUpdate.MoveFiles)
                    Else
                        Call Rollback(StepTypeUpdate.MoveFiles)
                    End If
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Runs the installation actions of the package. It needs at least one Install rule and
            ''' a working connection to the project databases. For each Install rule, the text up to
            ''' and including the first ".exe" names the program and the rest are its arguments.
            ''' "Ninguno" means no action; CHK_NET_hid.exe means verifying the project databases
            ''' with a retry prompt; any other program is started from the application folder and
            ''' followed through a named pipe until it disconnects.
            ''' </summary>
            Public Function ExecuteCHK() As Boolean
                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.CHK, .Status = StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty} 'StatusStep

                Try
                    SetProgressStatus(ProcessStep, msgExecutingSateliteInstallation)

                    If CancellationPending Then
                        Throw New Exception(strProcessCancelled)
                    End If

                    ' pi is typed Object, so its property assignments below are late-bound onto
                    ' the ProcessStartInfo.
                    Dim pi As Object = New ProcessStartInfo

                    ' UpdateSatellite(ProjectInfo) may pass Nothing when no cached record matches;
                    ' the record is then fetched for SatelliteName and NewVersion.
                    If Me.InstalacionInfo Is Nothing Then
                        Me.InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)

                    End If

                    If Me.InstalacionInfo.Reglas Is Nothing OrElse Not Me.InstalacionInfo.Reglas.Any(Function(a) a.Accion = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.EnumActionType.Install) Then
                        Throw New Exception(no_install_proccess)
                    End If

                    Try
                        Dim ProjectBll As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        ProjectBll.VerifyConnectionToProjectDatabases(ProyectInfo)

                    Catch ex As Exception
                        ' The specific connection error is replaced by
                        ' BDError_projectConfiguration.
                        Throw New Exception(BDError_projectConfiguration)
                    End Try


                    For Each inst As CLS_ReglaInfo In InstalacionInfo.Reglas
                        If (inst.Accion = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.EnumActionType.Install) Then
                            ' Example: "Setup.exe /u $USUARIO /p $PASSWORD" gives "Setup.exe".
                            ' Without ".exe", IndexOf returns -1 and the length becomes 3, so the
                            ' first three characters are taken; a parameter shorter than three
                            ' characters then throws and fails the step.
                            Dim argparams As String = inst.Parametros.Substring(0, inst.Parametros.IndexOf(".exe") + 4)

                            ' This test comes after the Substring call, which works for "Ninguno"
                            ' because it is longer than three characters. The rule is reported at
                            ' 0% and skipped.
                            If inst.Parametros.Trim.Equals("Ninguno") Then
                                ProcessStep.Status = StatusStepType._Processing
                                ProcessStep.ProgressAmount = 0
                                ProcessStep.Message = String.Format(excepNotInstallationNeeded, InstalacionInfo.Producto)

                                SetProgressStatus(ProcessStep, ProcessStep.Message)
                                Continue For
                            End If

                            ' The comparison with CHK_NET_hid.exe is exact and case-sensitive.
                            If argparams.Equals("CHK_NET_hid.exe") Then
                                Dim objProduct As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
                                Dim StrREASON As String = String.Empty
                                Dim dataBaseCreated As Boolean
                                ' Repeats VerifyProjectDatabases until it returns True or the user
                                ' answers No. StrREASON keeps the last exception message and is
                                ' shown in the prompt. Answering No ends the loop without failing
                                ' the step.
                                Do
                                    Try
                                        dataBaseCreated = objProduct.VerifyProjectDatabases(ProyectInfo)
                                    Catch ex As Exception
                                        StrREASON = ex.Message
                                    End Try

                                Loop While Not dataBaseCreated AndAlso MessageBox.Show(String.Format(internal_error_CHK_NET_execute, SHORT_NOMBRE_ENTIDAD, StrREASON), BDError, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes

                            Else
                                ' Continuing the example, arg becomes "/u $USUARIO /p $PASSWORD"
                                ' before substitution. Replace removes every occurrence of the
                                ' program name, not only the leading one.
                                Dim arg As String = inst.Parametros.Replace(argparams, String.Empty).Trim

                                Dim CLAVE_DESENCRIPTADA As String = "ADMINUSER"
                                Dim PASSWORD_DESENCRIPTADO As String = "<DEFAULT_PASSWORD>"

                                ' Chooses the login and password to place into the arguments: the
                                ' user with login ADMINUSER, or else the first user. The chosen
                                ' user is also stored in the global gUsuario. If GetFirstUser also
                                ' returns Nothing, the lines below throw and the step fails.
                                gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("ADMINUSER")

                                If gUsuario Is Nothing Then gUsuario = CLS_USUARIO.GetFirstUser()

                                ' A field that is Nothing keeps the preset value assigned above.
                                If gUsuario.Login IsNot Nothing Then CLAVE_DESENCRIPTADA = gUsuario.Login
                                If gUsuario.Password IsNot Nothing Then PASSWORD_DESENCRIPTADO = gUsuario.Password

                                ' Replace is case-sensitive, so only the exact tokens $USUARIO and
                                ' $PASSWORD are substituted.
                                arg = arg.Replace("$USUARIO", CLAVE_DESENCRIPTADA)
                                arg = arg.Replace("$PASSWORD", PASSWORD_DESENCRIPTADO)

                                Using myNewProcess As New Process()

                                    With myNewProcess
                                        ' The program path is always relative to the application
                                        ' folder, and the working directory is that file's folder.
                                        ' FileInfo.ToString returns the path it was built from.
                                        Dim executableFile As Object = New FileInfo(Path.Combine(PathFiles.MainPath, argparams))
                                        pi.FileName = executableFile.ToString()
                                        pi.WorkingDirectory = executableFile.DirectoryName
                                        pi.Arguments = arg
                                        .StartInfo = pi
                                        ' UseShellExecute must be False for output redirection.
                                        ' BeginOutputReadLine then reads standard output
                                        ' asynchronously, so the child process is not held up by a
                                        ' full output buffer.
                                        .StartInfo.UseShellExecute = False
                                        .StartInfo.RedirectStandardOutput = True
                                        Dim cts As CancellationTokenSource

                                        .Start()
                                        .BeginOutputReadLine()
                                        cts = New CancellationTokenSource
                                        Dim token As CancellationToken = cts.Token
                                        Dim pipeThread As Task

                                        Try
                                            ' Progress and errors from the started program arrive
                                            ' as messages on this single-instance, message-mode
                                            ' server pipe named PipeServerName.
                                            Using pipeServer As New System.IO.Pipes.NamedPipeServerStream(PipeServerName, IO.Pipes.PipeDirection.InOut, 1, IO.Pipes.PipeTransmissionMode.Message)
                                                ' Watchdog: after 10 seconds, unless cancelled, this
                                                ' task connects to the pipe itself, so
                                                ' WaitForConnection below cannot wait forever when
                                                ' the program never connects. That connection closes
                                                ' at once and yields only one read, which the check
                                                ' after the loop treats as a failed start.
                                                pipeThread = Task.Factory.StartNew(Sub()
                                                                                       Thread.Sleep(10000)
                                                                                       If Not token.IsCancellationRequested Then
                                                                                           Me.ConnectToFakePipe()
                                                                                       End If
                                                                                   End Sub, token)
                                                ' Blocks until the program or the watchdog connects.
                                                ' Cancelling straight afterwards stops a watchdog
                                                ' that has not yet woken.
                                                pipeServer.WaitForConnection()
                                                cts.Cancel()

                                                Dim messageReceived As String = String.Empty
                                                Dim completeMessage As String = String.Empty
                                                ' New Byte(1024) creates 1025 bytes, because VB
                                                ' array bounds are upper indices. The replacement
                                                ' buffer below keeps that size.
                                                Dim temporalMessage As Object = New Byte(1024) {}
                                                Dim incomingByte As Short = 0
                                                Do
                                                    pipeServer.Read(temporalMessage, 0, temporalMessage.Length())
                                                    messageReceived = System.Text.Encoding.UTF8.GetString(temporalMessage)
                                                    temporalMessage = New Byte(temporalMessage.Length() - 1) {}

                                                    ' Counts reads. A session with only one read, such
                                                    ' as the watchdog's empty connection, is treated as
                                                    ' a failed start after the loop.
                                                    incomingByte += 1

                                                    'a single message was got?
                                                    If pipeServer.IsMessageComplete Then
                                                        ' PipeMessageHead is stripped before the percent and
                                                        ' error markers are looked for.
                                                        completeMessage = messageReceived.Replace(PipeMessageHead, String.Empty)
                                                        CheckCompleteMessage(completeMessage, ProcessStep)
                                                        ' The loop ends only when a read completes a message
                                                        ' after the client has disconnected. An error
                                                        ' message ends it earlier by throwing.
                                                        If Not pipeServer.IsConnected Then
                                                            Exit Do
                                                        End If
                                                    End If
                                                Loop
                                                ' pipeThread is assigned before WaitForConnection,
                                                ' so in practice this is the read-count test.
                                                If pipeThread IsNot Nothing AndAlso incomingByte <= 1 Then
                                                    Throw New Exception(StartProcess)
                                                End If

                                            End Using
                                        Catch ex As Exception
                                            ' Rethrown with the message only; the outer handler
                                            ' sees a plain Exception.
                                            Throw New Exception(ex.Message)
                                        Finally
                                            ' Runs on success and on failure: the program gets 10
                                            ' seconds to exit and is killed otherwise, so it does
                                            ' not outlive the step.
                                            Dim IsOk As Boolean = .WaitForExit(10000)

                                            ' Task.Dispose is allowed only on a completed task,
                                            ' hence the IsCompleted check.
                                            If pipeThread IsNot Nothing AndAlso pipeThread.IsCompleted Then
                                                pipeThread.Dispose()
                                            End If

                                            If Not IsOk Then
                                                .Kill()
                                            End If
                                        End Try
                                    End With
                                End Using
                            End If

                        End If
                    Next

                    ProcessStep.Status = StatusStepType._Completed
                    ProcessStep.ProgressAmount = 100
                    ProcessStep.Message = Message_StepExecuteChk_Done
                    SetProgressStatus(ProcessStep, ProcessStep.Message)

                    Return True

                Catch ex As Exception
                    ProcessStep.Status = StatusStepType._Error
                    ProcessStep.Message = String.Format(internal_error_found_message, ex.Message)
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    If ProcessToPerform Then
                        Call BackStepInstallProcessError(StepTypeUpdate.CHK)
                    Else
                        Call Rollback(StepTypeUpdate.CHK)
                    End If

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Opens and closes a client connection to the local pipe PipeServerName within one
            ''' second, only to release WaitForConnection in ExecuteCHK. Any failure, including a
            ''' timeout when the real client already holds the single pipe instance, is ignored.
            ''' </summary>
            Private Sub ConnectToFakePipe()
                Try
                    Dim connectToPipe As New IO.Pipes.NamedPipeClientStream(PipeServerName)
                    connectToPipe.Connect(1000)
                    connectToPipe.Dispose()
                Catch ex As Exception
                    'do nothing
                End Try
            End Sub

            ''' <summary>
            ''' Interprets one pipe message. A PipeMessagePercent marker carries a number that
            ''' becomes the CHK step's progress, with msg_satelliteSetupOpened shown from 100
            ''' upwards. A PipeMessageError marker throws with the remaining text, which fails the
            ''' step and triggers its undo. Other messages are ignored. Example: the percent marker
            ''' followed by " 45 " reports 45% with no message.
            ''' </summary>
            Private Sub CheckCompleteMessage(m As String, ProcessStep As StatusStep)
                If m.Contains(PipeMessagePercent) Then
                    ' Integer.Parse throws on text that is not a number, which fails the step in
                    ' the same way as an error message.
                    Dim percent As Integer = Integer.Parse(m.Replace(PipeMessagePercent, String.Empty).Trim())
                    ProcessStep.Status = StatusStepType._Processing
                    ProcessStep.ProgressAmount = percent
                    ProcessStep.Message = If(percent >= 100, msg_satelliteSetupOpened, Nothing)
                    SetProgressStatus(ProcessStep)

                ElseIf m.Contains(PipeMessageError) Then
                    Throw New Exception(m.Replace(PipeMessageError, String.Empty).Trim)

                End If
            End Sub

            ''' <summary>
            ''' Final clean-up. It empties the download folder except for the newest zip of each
            ''' product, records the new version's DLL list, and notifies the server through
            ''' DeleteProductoByWs when both versions are known. A False answer from the server is
            ''' reported at 99% but does not fail the step. Failures are reported, and nothing is
            ''' undone.
            ''' </summary>
            Public Function DeleteZip() As Boolean
                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.DeleteZip, .Status = StatusStepType._Processing, .ProgressAmount = 0, .Message = msgDeletingSetupFiles} 'StatusStep
                Try
                    SetProgressStatus(ProcessStep, checking_path_zip)

                    If Directory.Exists(PathFiles.DownloadFullFolderName) Then
                        Dim dirInfo As New DirectoryInfo(PathFiles.DownloadFullFolderName)
                        Dim filesToDelete = dirInfo.GetFiles()
                        ' Subfolders, including the uncompressed package folder, are always
                        ' deleted.
                        Dim directoriesToDelete = dirInfo.GetDirectories()
                        ' After filtering, the array no longer holds the newest zip of each
                        ' product, so those zips stay in the folder and everything else listed is
                        ' deleted.
                        FilterFilesToDelete(filesToDelete)
                        ' Example: four files and one folder to delete give steps of 20%.
                        Dim stepValue As Double = 100 / Math.Max(1, filesToDelete.Count + directoriesToDelete.Count)
                        Dim CurrentProgress As Object = 0
                        For Each fileItem As FileInfo In filesToDelete
                            File.Delete(fileItem.FullName)
                            CurrentProgress += stepValue
                            ProcessStep.Status = StatusStepType._Processing
                            ProcessStep.ProgressAmount = CurrentProgress
                            ProcessStep.Message = Nothing
                            SetProgressStatus(ProcessStep)
                        Next
                        For Each DirectoryItem As DirectoryInfo In directoriesToDelete
                            Directory.Delete(DirectoryItem.FullName, True)
                            CurrentProgress += stepValue
                            ProcessStep.Status = StatusStepType._Processing
                            ProcessStep.ProgressAmount = CurrentProgress
                            ProcessStep.Message = Nothing
                            SetProgressStatus(ProcessStep)

                        Next

                    End If

                    ' Runs even when the download folder is missing. It depends on InstalacionInfo
                    ' set earlier by FindSatellite or ExecuteCHK.
                    Call UpdateDLLsFile()

                    If Not String.IsNullOrWhiteSpace(OldVersion) AndAlso Not String.IsNullOrWhiteSpace(NewVersion) Then


                        Dim resultValid As Boolean = CLS_ProductsProcess.DeleteProductoByWs(SatelliteName, OldVersion, NewVersion)
                        If Not resultValid Then
                            ProcessStep.Status = StatusStepType._Processing
                            ProcessStep.ProgressAmount = 99
                            ProcessStep.Message = Message_StepDeleteZip_Error
                            SetProgressStatus(ProcessStep)
                        End If
                    End If


                    'Delete the zip files for the target satellite
                    ProcessStep.Status = StatusStepType._Completed
                    ProcessStep.ProgressAmount = 100
                    ProcessStep.Message = Message_StepDeleteZip_Done
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Return True
                Catch ex As Exception
                    ProcessStep.Status = StatusStepType._Error
                    ProcessStep.Message = String.Format(internal_error_found_message, ex.Message)
                    SetProgressStatus(ProcessStep, ProcessStep.Message)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Removes from the array the zips to keep, so the caller deletes the rest. Among names
            ''' containing ".zip" and "_", the part before the first "_" is the product, and only
            ''' the zip with the highest System.Version per product is kept. Example: A_1.2.zip,
            ''' A_1.10.zip and B_2.0.zip keep A_1.10.zip and B_2.0.zip, while A_1.2.zip, zips
            ''' without "_" and non-zip files are deleted. Version text that does not parse fails
            ''' the whole DeleteZip step.
            ''' </summary>
            Private Sub FilterFilesToDelete(ByRef FilesToDeleteArray As FileInfo())
                Try
                    If FilesToDeleteArray IsNot Nothing AndAlso FilesToDeleteArray.Length > 0 Then
                        Dim allFiles As List(Of FileInfo) = FilesToDeleteArray.ToList()
                        Dim FilesChk As List(Of FileInfo) = allFiles.FindAll(Function(a) a.Name.Contains(".zip"))

                        If FilesChk IsNot Nothing AndAlso FilesChk.Count > 0 Then
                            Dim DeleteFiles As New List(Of String)
                            For Each Fileitem As FileInfo In FilesChk
                                If Fileitem.Name.Contains("_") Then
                                    Dim productTosearch As String = Fileitem.Name.Substring(0, Fileitem.Name.IndexOf("_"))
                                    If DeleteFiles.Count > 0 AndAlso DeleteFiles.Any(Function(a)
                                                                                         Return a.Substring(0, a.IndexOf("_")).Equals(productTosearch)
                                                                                     End Function) Then
                                        Dim oldItem As String = DeleteFiles.First(Function(a)
                                                                                      Return a.Substring(0, a.IndexOf("_")).Equals(productTosearch)
                                                                                  End Function)
                                        ' Replace removes the product text wherever it occurs, and
                                        ' every underscore, so "A_1.10.zip" yields "1.10", which
                                        ' is greater than 1.2 as a Version.
                                        Dim newItem = New Version(Fileitem.Name.Replace(productTosearch, String.Empty).Replace("_", String.Empty).Replace(".zip", String.Empty))
                                        Dim oldItemFormated = New Version(oldItem.Replace(productTosearch, String.Empty).Replace("_", String.Empty).Replace(".zip", String.Empty))
                                        ' Equal versions keep the file seen first.
                                        If newItem > oldItemFormated Then
                                            DeleteFiles.Remove(oldItem)
                                            DeleteFiles.Add(Fileitem.Name)
                                        End If
                                    Else
                                        DeleteFiles.Add(Fileitem.Name)
                                    End If
                                End If
                            Next
                            If DeleteFiles IsNot Nothing AndAlso DeleteFiles.Count > 0 Then
                                For Each fileitem As String In DeleteFiles
                                    allFiles.RemoveAll(Function(a) a.Name.Equals(fileitem))
                                Next
                            End If
                            ' ByRef lets the filtered array replace the caller's array.
                            FilesToDeleteArray = allFiles.ToArray()
                        End If
                    End If
                Catch ex As Exception
                    Throw New Exception(String.Format(internal_error_FilterFilesToDelete, ex.Message))
                End Try
            End Sub

            ''' <summary>
            ''' Rewrites the local DLL inventory. It drops every entry whose NameSatelite equals
            ''' SatelliteName, case-sensitively, and adds one entry per file in the installation
            ''' record, tagged with the record's Producto and Version. The next update removes these
            ''' entries only when Producto equals its SatelliteName exactly. A Nothing list from
            ''' LoadXML starts a new list, and a record without files leaves the satellite with no
            ''' entries.
            ''' </summary>
            Private Sub UpdateDLLsFile()
                Try
                    Dim ListCurrentDll As List(Of CLS_ProductsDLL.SateliteInfo) = CLS_ProductsDLL.LoadXML()
                    If ListCurrentDll Is Nothing Then
                        ListCurrentDll = New List(Of CLS_ProductsDLL.SateliteInfo)
                    End If
                    ListCurrentDll.RemoveAll(Function(a) a.NameSatelite = SatelliteName)
                    If Me.InstalacionInfo.Archivos IsNot Nothing AndAlso Me.InstalacionInfo.Archivos.Length > 0 Then
                        For Each archivoItem As CLS_ArchivoInfo In Me.InstalacionInfo.Archivos
                            Dim SateliteInfo As New CLS_ProductsDLL.SateliteInfo
                            SateliteInfo.NameSatelite = Me.InstalacionInfo.Producto
                            SateliteInfo.VersionSatelite = Me.InstalacionInfo.Version
                            SateliteInfo.NameDll = archivoItem.Nombre
                            SateliteInfo.VersionDll = archivoItem.Version
                            ListCurrentDll.Add(SateliteInfo)
                        Next
                    End If
                    CLS_ProductsDLL.SaveXML(ListCurrentDll)
                Catch ex As Exception
                    Throw New Exception(String.Format(inter_error_updateDLLsFile, ex.Message))
                End Try
            End Sub

#End Region

#Region "Method Private"
            ''' <summary>
            ''' Initialize the Path Files
            ''' </summary>
            Public Sub Initialize()
                ' Takes a snapshot of the three names. CLS_PathFiles copies them, so changing
                ' SatelliteName or a version afterwards needs another Initialize, as
                ' UpdateSatellite(ProjectInfo) does for each product.
                PathFiles = New CLS_PathFiles(Me.SatelliteName, Me.OldVersion, Me.NewVersion)
            End Sub
            ''' <summary>
            ''' Write the log
            ''' </summary>
            Public Sub WriteOnLog(text As String)
                ' Appends one formatted line. Empty text, a missing Versions folder, a PathFiles
                ' not yet initialised, or any other I/O error silently drops the line.
                Try
                    If String.IsNullOrEmpty(text) Then Return

                    File.AppendAllText(PathFiles.LogFullFileName, String.Format(logformat, text, Environment.NewLine))
                Catch
                    ' do nothing'
                End Try
            End Sub


            ''' <summary>
            ''' Central reporting point for every step. It stamps the status with this instance's
            ''' satellite, new version and project id, fires it as SHOW_WARNING_STEP, and writes
            ''' LogMessage, when given, to the log with a timestamp. The steps change and resend the
            ''' same StatusStep object, so a receiver that keeps the reference sees later changes.
            ''' </summary>
            Public Sub SetProgressStatus(ByVal status As StatusStep, Optional ByVal LogMessage As String = Nothing)
                status.ProductName = Me.SatelliteName
                status.Version = Me.NewVersion
                ' Without a project, ProyectId keeps whatever value the status object already has,
                ' which is 0 for a new one.
                If ProyectInfo IsNot Nothing Then status.ProyectId = ProyectInfo.Id

                If Me.CallBack IsNot Nothing Then
                    Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = SHOW_WARNING_STEP, .Obj = status})
                End If

                If Not String.IsNullOrWhiteSpace(LogMessage) Then
                    Dim strLogMessage As String = String.Format(logPrefix, DateTime.Now.ToLocalTime, LogMessage)
                    WriteOnLog(strLogMessage)
                End If
            End Sub

            ''' <summary>
            ''' Undoes completed steps from the failing one backwards by recursing down a fixed
            ''' chain: MoveFiles/CHK, UnzipSatellite, CompressFiles/BackupDB, BackupFiles,
            ''' DownloadSatellite. The first stage moves installed items back out; the second
            ''' deletes the extraction and, unless KeepDownloadedFile, the zip; the third extracts
            ''' the newest backup zip into the backup folder; the fourth moves those files into the
            ''' application folder where names are missing, which by then includes the files
            ''' MoveFiles replaced. Each stage resets its step's display.
            ''' </summary>
            Private Sub Rollback(ByVal stepName As StepTypeUpdate)
                backupCompleted = False
                Select Case stepName
                    Case StepTypeUpdate.MoveFiles, StepTypeUpdate.CHK
                        Call RollBackToPreviousStep(ProccessList)
                        Call ClearProgress(StepTypeUpdate.MoveFiles)
                        Call Rollback(StepTypeUpdate.UnzipSatellite)
                    Case StepTypeUpdate.UnzipSatellite
                        Call DeleteDownloadFile()
                        Call ClearProgress(StepTypeUpdate.UnzipSatellite)
                        Call Rollback(StepTypeUpdate.CompressFiles)
                    ' BackupDB shares this stage, so a database failure also brings back the file
                    ' backup, but it does not move out files that were already installed.
                    Case StepTypeUpdate.CompressFiles, StepTypeUpdate.BackupDB
                        Call DeleteUnzipDirectory()
                        Call ClearProgress(StepTypeUpdate.CompressFiles)
                        Call Rollback(StepTypeUpdate.BackupFiles)
                    Case StepTypeUpdate.BackupFiles
                        Call DeleteBackupSatelliteDirectory()
                        Call ClearProgress(StepTypeUpdate.BackupFiles)
                        Call Rollback(StepTypeUpdate.DownloadSatellite)
                    Case StepTypeUpdate.KillProcess, StepTypeUpdate.DownloadSatellite
                        Call ClearProgress(StepTypeUpdate.DownloadSatellite)
                        Call ClearProgress(StepTypeUpdate.SearchSatellite)
                End Select
            End Sub

            ''' <summary>
            ''' Shorter undo for fresh installs, which have no file backup. It moves installed items
            ''' back out, deletes the extraction and, unless KeepDownloadedFile, the zip, and clears
            ''' the displays of the earlier steps. Called for UnzipSatellite, it skips the first
            ''' stage.
            ''' </summary>
            Private Sub BackStepInstallProcessError(ByVal stepName As StepTypeUpdate)
                backupCompleted = False
                Select Case stepName
                    Case StepTypeUpdate.MoveFiles, StepTypeUpdate.CHK
                        Call RollBackToPreviousStep(ProccessList)
                        Call ClearProgress(StepTypeUpdate.BackupFiles)
                        Call BackStepInstallProcessError(StepTypeUpdate.UnzipSatellite)
                    Case StepTypeUpdate.UnzipSatellite
                        Call DeleteDownloadFile()
                        Call ClearProgress(StepTypeUpdate.KillProcess)
                        Call ClearProgress(StepTypeUpdate.DownloadSatellite)
                        Call ClearProgress(StepTypeUpdate.SearchSatellite)

                End Select
            End Sub

            ''' <summary>
            ''' Resets one step's display by sending status _Completed with 0 progress and the text
            ''' "Undo Process". The UI receives it like any other step update, and nothing is
            ''' logged.
            ''' </summary>
            Private Sub ClearProgress(ByVal stepName As StepTypeUpdate)
                Dim ProcessStep As New StatusStep With {.CurrentStep = stepName, .Status = StatusStepType._Completed, .ProgressAmount = 0, .Message = "Undo Process"}
                SetProgressStatus(ProcessStep)
            End Sub

            ''' <summary>
            ''' Requirement results use a different event name from pipeline steps. With no CallBack
            ''' they are dropped.
            ''' </summary>
            Public Sub SetRequirementStatus(ByVal status As StatusVerifyStep)
                If Me.CallBack IsNot Nothing Then
                    Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOW_WARNING_PRODUCT_VERIFY_STEP", .Obj = status})
                End If
            End Sub

            ''' <summary>
            ''' Acts only when the zip exists: it then deletes the extraction folder, ignoring
            ''' errors, and deletes the zip unless KeepDownloadedFile is set. If the zip is already
            ''' gone, the extraction folder stays. The DownloadSatellite display is reset in every
            ''' case.
            ''' </summary>
            Private Sub DeleteDownloadFile()
                Try
                    If File.Exists(PathFiles.DownloadFullFileName) Then
                        Try
                            If Directory.Exists(PathFiles.UncompressedFullFolderName) Then
                                Directory.Delete(PathFiles.UncompressedFullFolderName, True)
                            End If
                        Catch ex As Exception

                        End Try
                        If Not KeepDownloadedFile Then
                            File.Delete(PathFiles.DownloadFullFileName)
                        End If
                    End If

                Catch ex As Exception
                    Console.WriteLine(String.Format("Error deleting download file" & ": {0}", ex.Message))
                Finally
                    ClearProgress(StepTypeUpdate.DownloadSatellite)
                End Try
            End Sub

            ''' <summary>
            ''' Moves each recorded name from the application folder back to the same name in the
            ''' uncompressed folder, as a file when a file of that name exists and otherwise as a
            ''' directory. Names that are no longer present are skipped.
            ''' </summary>
            Private Sub RollBackToPreviousStep(LastProccessFiles As List(Of String))
                Dim originalFile As String
                Dim destinationFile As String
                For Each lastProccessItem As String In LastProccessFiles
                    originalFile = PathFiles.MainPath & "\" & lastProccessItem
                    destinationFile = PathFiles.UncompressedFullFolderName & "\" & lastProccessItem
                    If File.Exists(originalFile) Then
                        File.Move(originalFile, destinationFile)
                    Else
                        If Directory.Exists(originalFile) Then
                            Microsoft.VisualBasic.FileIO.FileSystem.MoveDirectory(originalFile, destinationFile)
                        End If
                    End If
                Next

                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.DownloadSatellite, .Status = StatusStepType._Completed, .ProgressAmount = 0, .Message = "Undo Process"}
                SetProgressStatus(ProcessStep)
            End Sub

            ''' <summary>
            ''' Restores backed-up files into the application folder. Each file is moved only where
            ''' no file of that name exists there; otherwise the backup copy is deleted. Errors on
            ''' single files are ignored, and the whole backup folder is deleted afterwards.
            ''' Progress counts down: with four files the values are 75, 50, 25 and 0.
            ''' </summary>
            Private Sub DeleteBackupSatelliteDirectory()

                Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.BackupFiles, .Status = StatusStepType._Processing, .ProgressAmount = 0, .Message = Nothing} 'StatusStep
                Dim MainDirectory As New DirectoryInfo(PathFiles.BackupSatelliteFullFolderName)

                If MainDirectory.Exists Then
                    Dim FilesList As FileInfo() = MainDirectory.GetFiles()
                    Dim step_ As Double = 100 / Math.Max(1, FilesList.Count)
                    Dim progress As Double = 0

                    For Each item As FileInfo In FilesList
                        Try
                            Dim newDir As String = Path.Combine(PathFiles.MainPath, item.Name)
                            If File.Exists(newDir) Then
                                item.Delete()
                            Else
                                item.MoveTo(newDir)
                            End If
                        Catch
                        End Try
                        progress += step_

                        ProcessStep.Status = StatusStepType._Processing
                        ProcessStep.ProgressAmount = 100 - progress
                        ProcessStep.Message = String.Format(removing_file_backupSatellite, item.Name)
                        SetProgressStatus(ProcessStep)

                    Next
                    Try
                        MainDirectory.Delete(True)
                    Catch
                    End Try
                End If

                ProcessStep.Status = StatusStepType._Completed
                ProcessStep.ProgressAmount = 0
                ProcessStep.Message = "Undo Process"
                SetProgressStatus(ProcessStep)


            End Sub

            ''' <summary>
            ''' Recovers the file backup. It picks the newest zip, by creation time, in
            ''' Versions\Backup whose name starts with &lt;satellite&gt;_&lt;old version&gt;, and
            ''' extracts it into the satellite backup folder for DeleteBackupSatelliteDirectory to
            ''' restore. When no zip is found, InvalidFileMessage is thrown, caught and only written
            ''' to the console, so the chain continues with nothing to restore.
            ''' </summary>
            Private Sub DeleteUnzipDirectory()
                Try
                    Dim DirectoryBackup As String = PathFiles.BackupFullFolderName
                    Dim FileBackup As String = PathFiles.BackupFullFileName

                    If Not Directory.Exists(DirectoryBackup) Then
                        ' The folder is created when missing so that the file search below runs
                        ' and reports the missing zip instead of failing on the directory.
                        Directory.CreateDirectory(DirectoryBackup)
                    End If

                    Dim dirInfo As New DirectoryInfo(DirectoryBackup)
                    ' Example: for ...\Sat_1.0.zip the prefix is Sat_1.0. It matches Sat_1.0.zip
                    ' and its time-stamped copies, and also names such as Sat_1.05.zip, because
                    ' only the start of the name is tested.
                    Dim SearchFileName As String = Path.GetFileNameWithoutExtension(Path.GetFileName(FileBackup))
                    Dim FilesTemp = From ln In dirInfo.GetFiles("*.zip", SearchOption.TopDirectoryOnly)
                                    Where ln.Name.StartsWith(SearchFileName)
                                    Order By ln.CreationTime Descending
                    Dim FilesToUnZipArray As FileInfo() = FilesTemp.ToArray()
                    If FilesToUnZipArray Is Nothing OrElse FilesToUnZipArray.Length <= 0 Then
                        Throw New Exception(InvalidFileMessage)
                    End If
                    FileBackup = FilesToUnZipArray(0).FullName
                    If Directory.Exists(DirectoryBackup) AndAlso File.Exists(FileBackup) Then
                        Using zipFile As ZipFile = ZipFile.Read(FileBackup)
                            AddHandler zipFile.ExtractProgress, AddressOf zipFile_Recover_ExtractProgress
                            zipFile.ExtractAll(PathFiles.BackupSatelliteFullFolderName, ExtractExistingFileAction.OverwriteSilently)
                            zipFile.Dispose()
                        End Using

                    End If


                    Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.CompressFiles, .Status = StatusStepType._Completed, .ProgressAmount = 0, .Message = "Undo Process"}
                    SetProgressStatus(ProcessStep)


                Catch ex As Exception
                    Console.WriteLine(String.Format(internal_error_deletingUnzipedDirectory, ex.Message))
                End Try
            End Sub

            ''' <summary>
            ''' Progress counts down from 100: after 1 of 4 entries it reports 75.
            ''' </summary>
            Private Sub zipFile_Recover_ExtractProgress(sender As Object, e As ExtractProgressEventArgs)
                If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then
                    Dim Progress As Integer = 100 - Math.Round(((e.EntriesExtracted * 100) / e.EntriesTotal))
                    Dim ProcessStep As New StatusStep With {.CurrentStep = StepTypeUpdate.CompressFiles, .Status = StatusStepType._Processing, .ProgressAmount = Progress, .Message = String.Format("Extracting {0}", If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName))} 'StatusStep
                    SetProgressStatus(ProcessStep)
                End If

            End Sub

#End Region

#Region "Class Path Files structure"

            ''' <summary>
            ''' Computes every path from the three names fixed at construction. Install targets,
            ''' backups and the log live under the application folder (MainPath and
            ''' MainPath\Versions). Downloads and the extraction live under the user's roaming
            ''' AppData folder. The extraction folder sits inside the download folder, so DeleteZip
            ''' removes it as a subdirectory.
            ''' </summary>
            Public Class CLS_PathFiles
                Private SatelliteName As String
                Private OldVersion As String
                Private NewVersion As String
                Public Const LorvavexSys As String = "Lorvavex.sys"
                Public Sub New(SatelliteName As String, OldVersion As String, NewVersion As String)
                    Me.SatelliteName = SatelliteName
                    Me.OldVersion = OldVersion
                    Me.NewVersion = NewVersion
                End Sub
                Public ReadOnly Property LogFullFileName As String
                    Get
                        ' The format uses only {0} and {1}, so the name is
                        ' <LogFilePrefix>_<satellite>.log, and every run for a satellite appends
                        ' to the same file in MainPath\Versions.
                        Return Path.Combine(MainPath, FolderName.Versions, String.Format("{0}_{1}.log", LogFilePrefix, Me.SatelliteName, Me.NewVersion, Now.ToString("dd-MM-yy_HH_mm_ss")))
                    End Get
                End Property

                Public ReadOnly Property MainPath As String
                    Get
                        ' Application.StartupPath is the folder of the running executable, so
                        ' installs always target the program's own folder.
                        Return Path.GetFullPath(Application.StartupPath)
                    End Get
                End Property

                Public ReadOnly Property AppDataMainPath As String
                    Get
                        ' Environment.SpecialFolder.ApplicationData is the user's roaming profile
                        ' folder, so downloads are per user while installs are per machine folder.
                        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), satellite_controls_update)
                    End Get
                End Property

                Public ReadOnly Property DownloadFullFolderName As String
                    Get
                        Return Path.Combine(AppDataMainPath, FolderName.Versions, FolderName.Downloads)
                    End Get
                End Property

                Public ReadOnly Property DownloadFullFileName As String
                    Get
                        ' Named <satellite>_<new version>.zip. DownloadVersion reuses a non-empty
                        ' file of this name, and FilterFilesToDelete groups files on the part
                        ' before the first underscore.
                        Return Path.Combine(DownloadFullFolderName, String.Format("{0}_{1}.zip", Me.SatelliteName, Me.NewVersion))
                    End Get
                End Property

                Public ReadOnly Property UncompressedFullFolderName As String
                    Get
                        Return Path.Combine(AppDataMainPath, FolderName.Versions, FolderName.Downloads, Me.SatelliteName)
                    End Get
                End Property

                Public ReadOnly Property BackupFullFolderName As String
                    Get
                        Return Path.Combine(Me.MainPath, FolderName.Versions, FolderName.Backup)
                    End Get
                End Property

                Public ReadOnly Property BackupSatelliteFullFolderName As String
                    Get
                        Return Path.Combine(Me.MainPath, FolderName.Versions, FolderName.Backup, Me.SatelliteName)
                    End Get
                End Property

                Public ReadOnly Property BackupFullFileName As String
                    Get
                        ' Named after the old version, because it holds the files being replaced.
                        Return Path.Combine(Me.BackupFullFolderName, String.Format("{0}_{1}.zip", Me.SatelliteName, Me.OldVersion))
                    End Get
                End Property

                Public Structure FolderName
                    Public Const Versions As String = "Versions"
                    Public Const Downloads As String = "Downloads"
                    Public Const Backup As String = "Backup"
                End Structure

            End Class

#End Region

        End Class
#End Region

        ''' <summary>
        ''' Runs the connection, write-permission, disk-space and backup-permission checks in that
        ''' order on one CLS_Processes. It stops only when a check throws internally and returns
        ''' False; a check that merely fails still lets the next one run. Results reach the UI only
        ''' through CallBack events, and any exception here is swallowed.
        ''' </summary>
        Public Sub VerifyRequirement(Optional ListProjectInfo As List(Of CLS_ProjectInfo) = Nothing)
            Try
                Dim Processes As New CLS_Processes
                Processes.CallBack = CallBack

                If Not Processes.CheckConnection() Then Return

                If Not Processes.DiskPermission() Then Return

                ' With a list, only projects with DoBackup contribute to the space estimate, and
                ' each project's CONFIG is switched in turn.
                If Not If(ListProjectInfo Is Nothing, Processes.DiskSpace(), Processes.DiskSpace(ListProjectInfo)) Then Return

                Processes.BackupPermission(ListProjectInfo)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Brackets the checks with the PROCESS_STARTED, VERIFY_COMPLETED and PROCESS_FINISHED
        ''' events. VerifyRequirement swallows its own exceptions, so PROCESS_ERROR appears only
        ''' when posting an event fails. PROCESS_FINISHED is posted in every case.
        ''' </summary>
        Public Sub VerifyRequirements(ProjectsList As List(Of CLS_ProjectInfo))
            Try
                PostCallbackString(CallBack, PROCESS_STARTED, Nothing)
                VerifyRequirement(ProjectsList)
                PostCallbackString(CallBack, VERIFY_COMPLETED, Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, PROCESS_ERROR, ex.Message)
            Finally
                PostCallbackString(CallBack, PROCESS_FINISHED, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Stages one product's new version on disk: find, download, stop running copies, back up
        ''' and compress the current files, extract and move the new files into place, then clean up
        ''' unless KeepDownloadedFile is set. It runs neither BackupDB nor ExecuteCHK;
        ''' UpdateSatellite(ProjectInfo) does those later per project and reuses the records added
        ''' to Installations.
        ''' </summary>
        Public Sub DownloadSatellite(ProductInfo As CLS_ProductInfo)
            Try
                Dim Processes As New CLS_Processes With {.CallBack = CallBack, .SatelliteName = ProductInfo.Name, .OldVersion = ProductInfo.Version, .NewVersion = ProductInfo.NewVersion}
                Processes.Initialize()

                If Not Processes.FindSatellite(True) Then Return

                ' Added before the download, so the record is kept even if a later step fails.
                Installations.Add(Processes.InstalacionInfo)

                If Not Processes.DownloadVersion() Then Return
                If Not Processes.KillProcess() Then Return
                If Not Processes.BackCurrentVersion() Then Return
                If Not Processes.CompressBackupFiles() Then Return
                If Not Processes.unZipFile() Then Return
                If Not Processes.MoveFiles() Then Return

                If Not KeepDownloadedFile Then
                    Processes.DeleteZip()
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format(msgUpdateSatelliteError, ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Processes the products one after another. A failed product does not stop the next one,
        ''' because DownloadSatellite catches its own errors; PROCESS_COMPLETED therefore follows
        ''' even partial failures.
        ''' </summary>
        Public Sub DownloadSatellites(ProductsList As List(Of CLS_ProductInfo))
            Try
                PostCallbackString(CallBack, PROCESS_STARTED, Nothing)
                For Each ProductInfo As CLS_ProductInfo In ProductsList
                    DownloadSatellite(ProductInfo)
                Next
                PostCallbackString(CallBack, PROCESS_COMPLETED, Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, PROCESS_ERROR, ex.Message)
            Finally
                PostCallbackString(CallBack, PROCESS_FINISHED, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Finishes the update of one project after DownloadSatellites. It skips projects without
        ''' backup permission, saves the project's connection settings under UpdateConfigFileName,
        ''' and backs up the databases once if DoBackup is set. Then, for each selected product that
        ''' the server still lists, it runs ExecuteCHK and records 2 or 3 in UpdateCompleted. A
        ''' failing product is logged and the loop moves on; products missing from the server keep
        ''' their code.
        ''' </summary>
        Public Sub UpdateSatellite(ProjectInfo As CLS_ProjectInfo)
            Try
                If Not ProjectInfo.BackupPermission Then Return

                Dim ConfigInfo As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(ProjectInfo)
                ConfigInfo.LoadXMLSchema()
                ConfigInfo.ConfigFileName = UpdateConfigFileName
                ConfigInfo.Save()

                ' One CLS_Processes serves every product of the project. Its names and paths are
                ' reset for each product below, while ProyectInfo stays the same.
                Dim Processes As New CLS_Processes With {.CallBack = CallBack, .ProyectInfo = ProjectInfo}
                Processes.Initialize()

                ' A failed database backup abandons the whole project before any installer runs.
                If Not Processes.BackupDB(ProjectInfo.DoBackup) Then Return

                Dim ListaProductos As List(Of CLS_ProductoSatelliteInfo) = CLS_ProductsProcess.GetProducts(ProjectInfo)

                For Each ProductItem As CLS_ProductInfo In ProjectInfo.ProductsListInfo
                    Try
                        Dim ServerProduct As CLS_ProductoSatelliteInfo = ListaProductos.Find(Function(a) a.Name.Equals(ProductItem.Name, StringComparison.OrdinalIgnoreCase))
                        If ServerProduct IsNot Nothing Then
                            With Processes
                                .SatelliteName = ProductItem.Name
                                .OldVersion = ProductItem.Version
                                .NewVersion = ServerProduct.Version
                            End With
                            If Installations IsNot Nothing Then
                                ' A cached record must match the product name and new version
                                ' exactly, case-sensitively. When none does, InstalacionInfo
                                ' becomes Nothing and ExecuteCHK fetches the record itself.
                                Processes.InstalacionInfo = Installations.Find(Function(a) a.Producto.Equals(Processes.SatelliteName) AndAlso a.Version.Equals(Processes.NewVersion))
                            End If
                            Processes.Initialize()
                            ' 2 means success and 3 means failure; these are the codes read by
                            ' CLS_ProjectInfo.UpdateCompleted.
                            ProductItem.UpdateCompleted = If(Processes.ExecuteCHK(), 2, 3)
                        End If
                    Catch ex As Exception
                        Console.WriteLine(String.Format(msgUpdateProductError, ProductItem.Name, ex.Message))
                    End Try
                Next
            Catch ex As Exception
                Console.WriteLine(String.Format(msgUpdateProjectError, ex.Message))
            End Try
        End Sub

        Public Sub UpdateSatellites(ProjectsProductsList As List(Of CLS_ProjectInfo))
            Try
                PostCallbackString(CallBack, PROCESS_STARTED, Nothing)
                For Each ProjectItem As CLS_ProjectInfo In ProjectsProductsList
                    UpdateSatellite(ProjectItem)
                Next
                PostCallbackString(CallBack, PROCESS_COMPLETED, Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, PROCESS_ERROR, ex.Message)
            Finally
                PostCallbackString(CallBack, PROCESS_FINISHED, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Lists products that have a server version, across all projects. Each local product found
        ''' in its project's server list, by name ignoring case, gets NewVersion set to the server
        ''' version, whether or not it differs from the installed one. A product and version already
        ''' listed from an earlier project is not added again, so the first project's object stands
        ''' for it. Any failure is wrapped with msgGetUpdatesError.
        ''' </summary>
        Public Shared Function GetAllSatellitesUpdates(ProjectsList As List(Of CLS_ProjectInfo)) As List(Of CLS_ProductInfo)
            Try
                Dim Result As New List(Of CLS_ProductInfo)
                For Each ProjectItem As CLS_ProjectInfo In ProjectsList
                    Dim ServerProducts As List(Of CLS_ProductoSatelliteInfo) = CLS_ProductsProcess.GetProducts(ProjectItem)
                    ' Server products are fetched even for projects without a product list; those
                    ' projects then contribute nothing.
                    If ProjectItem.ProductsListInfo Is Nothing Then Continue For

                    For Each ProductItem As CLS_ProductInfo In ProjectItem.ProductsListInfo
                        Dim ServerProduct As CLS_ProductoSatelliteInfo = ServerProducts.Find(Function(a) a.Name.Equals(ProductItem.Name, StringComparison.OrdinalIgnoreCase))
                        If ServerProduct IsNot Nothing Then
                            ProductItem.NewVersion = ServerProduct.Version
                            If Result.Find(Function(a) a.Name.Equals(ServerProduct.Name, StringComparison.OrdinalIgnoreCase) AndAlso a.NewVersion.Equals(ServerProduct.Version, StringComparison.OrdinalIgnoreCase)) Is Nothing Then
                                Result.Add(ProductItem)
                            End If
                        End If
                    Next
                Next
                Return Result
            Catch ex As Exception
                Throw New Exception(String.Format(msgGetUpdatesError, ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Sends a plain string event under the given step name. Callback must not be Nothing.
        ''' </summary>
        Public Shared Sub PostCallbackString(Callback As CLS_BackgroundCallBack, StepCustom As String, str As String)
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = StepCustom, .StrValue = str})
        End Sub

        ''' <summary>
        ''' Install-time version of VerifyRequirement. It also checks the dependency rules for
        ''' SatelliteName and SatelliteVersion and copies the backup-size estimate into this object.
        ''' VerifyComplete becomes True when all five calls return True, which means that none
        ''' threw, not that every requirement passed.
        ''' </summary>
        Public Sub VerifyRequirementInstall(Optional ListProjectInfo As List(Of CLS_ProjectInfo) = Nothing)
            Try
                Dim Processes As New CLS_Processes With {.CallBack = CallBack}
                Dim result As Boolean = Processes.CheckConnection()
                If Not result Then Return

                result = Processes.DiskPermission()
                If Not result Then Return

                result = If(ListProjectInfo Is Nothing, Processes.DiskSpace(), Processes.DiskSpace(ListProjectInfo))
                If Not result Then Return

                ' Copied before BackupPermission, so the estimate is kept even if a later check
                ' throws.
                backupSize = Processes.backupSize

                result = Processes.BackupPermission(ListProjectInfo)
                If Not result Then Return

                result = Processes.CheckRulesDependencia(SatelliteName, SatelliteVersion)
                If Not result Then Return

                VerifyComplete = result
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Same event bracketing as VerifyRequirements, running the install checks without a
        ''' project list.
        ''' </summary>
        Public Sub VerifyRequirementstInstall()
            Try
                PostCallbackString(CallBack, PROCESS_STARTED, Nothing)
                VerifyRequirementInstall()
                PostCallbackString(CallBack, VERIFY_COMPLETED, Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, PROCESS_ERROR, ex.Message)
            Finally
                PostCallbackString(CallBack, PROCESS_FINISHED, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Full update of one product for ProyectINFOInstall: find and download, stop running
        ''' copies, back up and compress the current files, back up the databases when allowed,
        ''' extract and move the new files, run the installer unless OnlyUpdateDlls, and clean up
        ''' unless KeepDownloadedFile. Each step undoes its own work on failure, so this method only
        ''' stops at the first False. installComplete is set only when every step succeeded.
        ''' </summary>
        Public Sub UpdateSatellite(ProductInfo As CLS_ProductInfo)
            Try
                Dim Processes As New CLS_Processes With {.CallBack = CallBack, .SatelliteName = ProductInfo.Name, .OldVersion = ProductInfo.Version, .NewVersion = ProductInfo.NewVersion, .ProyectInfo = ProyectINFOInstall, .ProcessToPerform = isInstallProcess, .KeepDownloadedFile = True}
                Processes.Initialize()

                Dim result As Boolean = Processes.FindSatellite(True)
                If Not result Then Return

                Installations.Add(Processes.InstalacionInfo)

                result = Processes.DownloadVersion()
                If Not result Then Return

                result = Processes.KillProcess()
                If Not result Then Return

                result = Processes.BackCurrentVersion()
                If Not result Then Return

                result = Processes.CompressBackupFiles()
                If Not result Then Return

                ' Fetches the record again to read its rules. A Nothing record throws on the next
                ' line and is only logged to the console.
                Dim InstallInfo As CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(ProductInfo.Name, ProductInfo.NewVersion)
                Dim DoBackupDB As Boolean = True
                ' The database backup is skipped when any rule is NoBackup, when only DLLs are
                ' updated, or when doBackup is False. Example: doBackup True, OnlyUpdateDlls False
                ' and one NoBackup rule still give BackupDB(False).
                If InstallInfo.Reglas IsNot Nothing Then
                    If InstallInfo.Reglas.Any(Function(a) a.Accion = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.EnumActionType.NoBackup) Then
                        DoBackupDB = False
                    End If
                End If
                If OnlyUpdateDlls Then
                    DoBackupDB = False
                End If
                If Not doBackup Then
                    DoBackupDB = False
                End If

                ' With False, BackupDB only reports its completion message with the backup size.
                result = Processes.BackupDB(DoBackupDB)
                If Not result Then Return

                result = Processes.unZipFile()
                If Not result Then Return

                result = Processes.MoveFiles()
                If Not result Then Return

                If Not OnlyUpdateDlls Then
                    result = Processes.ExecuteCHK()
                    If Not result Then Return
                End If

                If Not KeepDownloadedFile Then
                    result = Processes.DeleteZip()
                    If Not result Then Return
                End If

                installComplete = result
            Catch ex As Exception
                Console.WriteLine(String.Format(msgUpdateSatelliteError, ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Fresh install of one product. There are no running copies to stop and no file backup, so
        ''' it goes straight from the download to extraction and moving, then the database backup,
        ''' the installer and the clean-up, with the same rules as UpdateSatellite(ProductInfo).
        ''' ProcessToPerform comes from isInstallProcess, so failures in extraction, moving and the
        ''' installer use BackStepInstallProcessError.
        ''' </summary>
        Public Sub NewInstallSatellite(ProductInfo As CLS_ProductInfo)
            Try
                Dim Processes As New CLS_Processes With {.CallBack = CallBack, .SatelliteName = ProductInfo.Name, .OldVersion = ProductInfo.Version, .NewVersion = ProductInfo.NewVersion, .ProyectInfo = ProyectINFOInstall, .ProcessToPerform = isInstallProcess, .KeepDownloadedFile = True}
                Processes.Initialize()

                Dim result As Boolean = Processes.FindSatellite(True)
                If Not result Then Return

                Installations.Add(Processes.InstalacionInfo)

                result = Processes.DownloadVersion()
                If Not result Then Return

                result = Processes.unZipFile()
                If Not result Then Return

                result = Processes.MoveFiles()
                If Not result Then Return

                Dim InstallInfo As CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(ProductInfo.Name, ProductInfo.NewVersion)
                Dim DoBackupDB As Boolean = True
                If InstallInfo.Reglas IsNot Nothing Then
                    If InstallInfo.Reglas.Any(Function(a) a.Accion = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.EnumActionType.NoBackup) Then
                        DoBackupDB = False
                    End If
                End If
                If OnlyUpdateDlls Then
                    DoBackupDB = False
                End If
                If Not doBackup Then
                    DoBackupDB = False
                End If

                ' A failure here runs Rollback from the BackupDB stage. That stage does not move
                ' out the files already placed by MoveFiles, and it finds no backup zip to
                ' restore.
                result = Processes.BackupDB(DoBackupDB)
                If Not result Then Return

                If Not OnlyUpdateDlls Then
                    result = Processes.ExecuteCHK()
                    If Not result Then Return
                End If

                If Not KeepDownloadedFile Then
                    result = Processes.DeleteZip()
                    If Not result Then Return
                End If

                installComplete = result
            Catch ex As Exception
                Console.WriteLine(String.Format(msgNewInstallSatelliteError, ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Brackets one install or update with callback events and chooses the path by
        ''' isInstallProcess. PROCESS_COMPLETED is posted even when the chosen pipeline stopped
        ''' early, because both pipelines catch their own errors.
        ''' </summary>
        Public Sub NewInstallSatellites(ProductInfo As CLS_ProductInfo)
            Try
                PostCallbackString(CallBack, PROCESS_STARTED, Nothing)
                If isInstallProcess Then
                    NewInstallSatellite(ProductInfo)
                Else
                    UpdateSatellite(ProductInfo)
                End If
                PostCallbackString(CallBack, PROCESS_COMPLETED, Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, PROCESS_ERROR, ex.Message)
            Finally
                PostCallbackString(CallBack, PROCESS_FINISHED, Nothing)
            End Try
        End Sub
    End Class
End Namespace
