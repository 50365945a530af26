' Runs a named option from a space-separated argument string and hands the caller a ServerZero
' Response. ExecuteOption passes the tokens to Login, which loads the global configuration if
' needed, checks the database connections and the user, and splits out the option key and the
' extra parameters. For the only option, RISKS, VerifySelectProject first repoints the global
' configuration at a chosen project; CheckRisks then verifies the license, ensures Projects.sys
' exists and runs the risk check. Results and failures alike become a Response built from a
' pipe-separated string, and all steps share state through [GLOBAL].CONFIG and [GLOBAL].gUsuario.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.EVRERA

Namespace Common.BusinessLayer

Public Class CLS_Execute
    Public Property OptionKey As String
    Public Property ParameterList As List(Of String)
    Private Property ExecutionPath As String
    Private ErrorMessage As String = String.Empty
    ''' <summary>
    ''' Holds the outcome that ExecuteOption returns. CheckRisks replaces it on success, and
    ''' ExecuteOption's handler replaces it on failure.
    ''' </summary>
    Private ResponseSZ As PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response = New PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response
    ''' <summary>
    ''' First field of every response string built here.
    ''' </summary>
    Private IDbitacora As String = "1"
    Private PathCorp As String = String.Empty
    Private IdProject As Integer = 0

    ''' <summary>
    ''' Returns an empty string on success and a Spanish message otherwise, without throwing. The
    ''' expected tokens are user, password and option key, followed by any extra parameters.
    ''' </summary>
    Public Function Login(Parameters() As String, Path As String) As String
        Try
            'Nos Logeamos al sistema
            Me.PathCorp = Path
            ' Configuration is built from Path only when none exists or its system connection
            ' string is empty. A configuration already set in this process, including one
            ' repointed by VerifySelectProject, is reused as it is.
            If [GLOBAL].CONFIG Is Nothing OrElse String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                [GLOBAL].CONFIG = New PROCNASA.BusinessLayer.CLS_Config99("Lorvavex", Path)
                [GLOBAL].CONFIG.Read()
                [GLOBAL].CONFIG.CONN_STRING_SIST = [GLOBAL].CONFIG.EstuderConnectionString
                [GLOBAL].CONFIG.CONN_STRING_PASS = [GLOBAL].CONFIG.PassConnectionString
                [GLOBAL].CONFIG.CONN_STRING_BOOK = [GLOBAL].CONFIG.SystemConnectionString
                [GLOBAL].CONFIG.CLAVE_SISTEMA = "Minetra"
            End If
            ' Both the system and the password databases must answer before the user is checked,
            ' because the user lookup uses the password connection.
            If Not DataAccess.SqlHelper.VerifyDatabaseConnection([GLOBAL].CONFIG.SystemConnectionString) OrElse Not DataAccess.SqlHelper.VerifyDatabaseConnection([GLOBAL].CONFIG.PassConnectionString) Then
                Return String.Format("No fue posible conectarse con los datos de conexion: {0}", [GLOBAL].CONFIG.ProjectName)
            Else
                ' The tokens user1 pw1 RISKS [ProjectId=7] give OptionKey RISKS and a
                ' ParameterList holding one item. With only three tokens, ParameterList is not
                ' assigned and keeps any earlier value or Nothing.
                If Parameters.Length > 1 Then
                    If Classes.CLS_USUARIO.ExistUsuario_(Parameters(0), Parameters(1), [GLOBAL].CONFIG.PassConnectionString) Then
                        [GLOBAL].gUsuario = Classes.CLS_USUARIO.GetUsuaurioByLogin_(Parameters(0))
                    Else
                        Return "El usuario especificado no existe, favor de verificar los datos."
                    End If
                Else
                    Return "No se establecieron los datos de usuario"
                End If
                If Parameters.Length > 2 Then
                    Me.OptionKey = Parameters(2)
                    If (Parameters.Length > 3) Then
                        Me.ParameterList = New List(Of String)
                        For i = 3 To Parameters.Length - 1
                            Me.ParameterList.Add(Parameters(i))
                        Next
                    End If
                Else
                    Return "No se ha especificado la opción a ejecutar"
                End If
            End If
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function ExecuteOption(Id As String, args As String, path As String) As Object
        Try
            ' Splitting on single spaces turns a value that contains spaces into several tokens,
            ' and doubled spaces give empty tokens.
            Dim Parameters() As String = args.Split(" "c)
            Dim result As String = String.Empty
            Me.ExecutionPath = path
            Dim login As String = Me.Login(Parameters, path)
            ' A login message is thrown so that the handler below turns it into a failed response.
            If Not String.IsNullOrEmpty(login) Then Throw New Exception(login)
            ' The key match is case-sensitive.
            Select Case Me.OptionKey
                Case "RISKS" 'Revisión de riesgos
                    ' Project selection must come first, because it sets the [GLOBAL].CONFIG
                    ' values that CheckRisks reads, including LicenseSerial.
                    Me.VerifySelectProject(Me.ParameterList)
                    Me.CheckRisks()
                Case Else
                    Throw New Exception(String.Format("La opción especificada [{0}] no existe", Me.OptionKey))
            End Select
            Return Me.ResponseSZ
        Catch ex As Exception
            ' The format yields ten pipe-separated fields: 1, False and the message, followed by
            ' seven empty ones. A full Response is built with OK False and the message as
            ' Description. A pipe inside the message would shift the later fields.
            Me.ResponseSZ = Me.GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", Me.IDbitacora, False, ex.Message))
            Return Me.ResponseSZ
        End Try
    End Function

    ''' <summary>
    ''' Relies on the ExecutionPath that ExecuteOption sets. Failures are logged and rethrown with a
    ''' CheckRisks prefix, leaving ResponseSZ unchanged for the caller's handler to replace.
    ''' </summary>
    Public Sub CheckRisks()
        Try
            Dim Minetra As New CLS_LicenseVerification
            If Not Minetra.VerifyLicenseMinetra Then
                Throw New Exception("Su licencia de minetra ha expirado.")
            Else 'verificando existencia del archivo de proyecto.
                ' Projects.sys in the execution folder is created only when it is missing, from
                ' the project list the license service returns for the configured license serial.
                ' An existing file is not refreshed here.
                Dim FileName As String = IO.Path.Combine(Me.ExecutionPath, "Projects.sys")
                If Not IO.File.Exists(FileName) Then
                    Dim ClsSrcv As New CLS_LicenseServiceProxy
                    ClsSrcv.LicenseServiceActive()
                    Dim lstProjectsInfo As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = ClsSrcv.GetProjects([GLOBAL].CONFIG.LicenseSerial)
                    Dim Project As New CLS_Project(Me.ExecutionPath)
                    Project.SerializeProjects(lstProjectsInfo)
                End If
            End If
            Dim Risks As New eBook.BusinessLayer.InternalBooks.CLS_Risks_BAL
            Risks.CheckRisks(Me.ExecutionPath)
            ' The string carries True, so parsing already sets OK; the next line sets it again.
            Me.ResponseSZ = Me.GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", Me.IDbitacora, True, "Proceso finalizado correctamente."))
            Me.ResponseSZ.OK = True
        Catch ex As Exception
            eBook.BusinessLayer.Functions.Log(String.Format("CheckRisks: {0}", ex.Message), EventLogEntryType.Error, 0)
            Throw New Exception(String.Format("CheckRisks: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Splits on '|'. With at least ten fields, OK is set by comparing field 1, trimmed and
    ''' lower-cased, to "true", and Description comes from field 2. With fewer fields the Response
    ''' keeps its defaults and has no Data, and fields past the tenth are dropped.
    ''' </summary>
    Private Function GetResponseFromString(_result As String) As PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response
        Dim _response As New PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response
        Try
            Dim _result2() As String = _result.Split("|"c)
            If _result2.Length >= 10 Then
                _response.OK = _result2(1).Trim.ToLower = "true"
                _response.Description = _result2(2)
                'Creación del datatable
                Dim dt As New DataTable("Response")
                Dim dr As DataRow
                'Agregamos las columnas
                For i = 1 To 10
                    ' Columns are named Campo1 to Campo10 while the row is filled from indexes 0
                    ' to 9, so Campo1 holds field 0, the log id.
                    dt.Columns.Add(String.Format("Campo{0}", i.ToString), GetType(String))
                Next
                'Agregamos las filas
                dr = dt.NewRow
                For i = 0 To 9
                    dr(i) = _result2(i)
                Next
                dt.Rows.Add(dr)

                'Creamos un dataset con la información
                Dim ds As New DataSet("Result")
                ds.Tables.Add(dt)
                ' Data carries the one-row table as DataSet XML under the root Result.
                _response.Data = ds.GetXml
            End If
            Return _response
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Does nothing unless some parameter contains [ProjectId=, and only the first such parameter
    ''' is used.
    ''' </summary>
    Private Sub VerifySelectProject(paramList As List(Of String))
        If Not paramList Is Nothing AndAlso paramList.Count > 0 Then
            'Verificando si en el listado de parámetros existe el que hace referencia al Id del Proyecto
            Dim param As String = paramList.Find(Function(x As String) x.Contains("[ProjectId="))
            If Not String.IsNullOrEmpty(param) Then
                ' The first run of digits is taken, so [ProjectId=42] gives 42. With no digits the
                ' value is empty, and Convert.ToInt32 throws a FormatException.
                Dim idproject As String = System.Text.RegularExpressions.Regex.Match(param, "\d+").Value
                'Nos conectamos al proyecto desde el archivo de proyectos. (:
                Dim ProjectBusiness As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                Dim ProjectSource As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                ' The local project file is tried first. The license web service is asked only
                ' when that lookup returns Nothing, and Using disposes the proxy afterwards.
                ProjectSource = ProjectBusiness.GetProjectFromSys(Convert.ToInt32(idproject))
                If ProjectSource Is Nothing Then
                    Using proxy As New MinetraLicenseService.Service
                        proxy.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd
                        proxy.AuthSoapHdValue.UserName = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("1gDNeexae/cAKiKakE3Oig=="))
                        proxy.AuthSoapHdValue.Password = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("gU6O+syxiutuxzLfGOES8T=="))
                        Dim ProjectInfo = proxy.GetProject(Convert.ToInt32(idproject))
                        If ProjectInfo Is Nothing Then
                            ' The dialog appears before the exception, so a box is shown even
                            ' though the failure is also reported in the response.
                            MessageBox.Show(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", idproject))
                            ' The exception reaches ExecuteOption, which returns a failed
                            ' response to the caller.
                            Throw New Exception(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", idproject))
                        Else
                            ' A project built from the service gets IdSerial 0 and an empty
                            ' LicenseSerial, which become CONFIG.LicenseCode and
                            ' CONFIG.LicenseSerial below.
                            ProjectSource = New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                            ProjectSource.EstuderDatabase = ProjectInfo.EstuderDatabsase
                            ProjectSource.PasswordDatabase = ProjectInfo.PasswordDatabase
                            ProjectSource.EbookDatabase = ProjectInfo.EbookDatabase
                            ProjectSource.PasswordPassword = ProjectInfo.PasswordPassword
                            ProjectSource.ConfigurationName = ProjectInfo.ConfigurationName
                            ProjectSource.PasswordServer = ProjectInfo.PasswordServer
                            ProjectSource.PasswordUser = ProjectInfo.PasswordUser
                            ProjectSource.IdSerial = 0
                            ProjectSource.Id = ProjectInfo.Id
                            ProjectSource.LicenseObjectId = ProjectInfo.LicenseObjectId
                            ProjectSource.LicenseSerial = String.Empty
                        End If
                    End Using
                End If
                'Asignando datos de configuración
                [GLOBAL].CONFIG.DbEstuder = ProjectSource.EstuderDatabase
                ' These assignments overwrite the shared global configuration, so every later user
                ' of [GLOBAL].CONFIG in this process sees the selected project.
                [GLOBAL].CONFIG.DbPass = ProjectSource.PasswordDatabase
                [GLOBAL].CONFIG.DbSystem = ProjectSource.EbookDatabase
                [GLOBAL].CONFIG.Password = ProjectSource.PasswordPassword
                [GLOBAL].CONFIG.ProjectName = ProjectSource.ConfigurationName
                [GLOBAL].CONFIG.Server = ProjectSource.PasswordServer
                [GLOBAL].CONFIG.Username = ProjectSource.PasswordUser
                [GLOBAL].CONFIG.LicenseCode = ProjectSource.IdSerial.ToString
                [GLOBAL].CONFIG.ProjectCode = ProjectSource.Id.ToString
                [GLOBAL].CONFIG.LicenseObjectId = ProjectSource.LicenseObjectId
                [GLOBAL].CONFIG.LicenseSerial = ProjectSource.LicenseSerial
                'Construimos las cadenas de conexión del proyecto
                If Not String.IsNullOrEmpty([GLOBAL].CONFIG.Username) Then
                    ' A non-empty username gives SQL login strings: server srv, user u, password p
                    ' and system database Book produce server=srv;uid=u;pwd=p;database=Book. The
                    ' Else branch uses integrated security instead.
                    [GLOBAL].CONFIG.SystemConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}", [GLOBAL].CONFIG.Server.ToString.Trim, [GLOBAL].CONFIG.Username.ToString.Trim, [GLOBAL].CONFIG.Password.ToString.Trim, [GLOBAL].CONFIG.DbSystem.ToString.Trim)
                    [GLOBAL].CONFIG.PassConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}", [GLOBAL].CONFIG.Server.ToString.Trim, [GLOBAL].CONFIG.Username.ToString.Trim, [GLOBAL].CONFIG.Password.ToString.Trim, [GLOBAL].CONFIG.DbPass.ToString.Trim)
                    [GLOBAL].CONFIG.EstuderConnectionString = String.Format("server={0};uid={1};pwd={2};database={3}", [GLOBAL].CONFIG.Server.ToString.Trim, [GLOBAL].CONFIG.Username.ToString.Trim, [GLOBAL].CONFIG.Password.ToString.Trim, [GLOBAL].CONFIG.DbEstuder.ToString.Trim)
                Else
                    [GLOBAL].CONFIG.SystemConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", [GLOBAL].CONFIG.DbSystem.ToString.Trim, [GLOBAL].CONFIG.Server.ToString.Trim)
                    [GLOBAL].CONFIG.PassConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", [GLOBAL].CONFIG.DbPass.ToString.Trim, [GLOBAL].CONFIG.Server.ToString.Trim)
                    [GLOBAL].CONFIG.EstuderConnectionString = String.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", [GLOBAL].CONFIG.DbEstuder.ToString.Trim, [GLOBAL].CONFIG.Server.ToString.Trim)
                End If

                ' The CONN_STRING fields are refreshed from the new strings with the same mapping
                ' Login uses, but the system key becomes AuditaNet rather than Minetra.
                [GLOBAL].CONFIG.CONN_STRING_SIST = [GLOBAL].CONFIG.EstuderConnectionString
                [GLOBAL].CONFIG.CONN_STRING_PASS = [GLOBAL].CONFIG.PassConnectionString
                [GLOBAL].CONFIG.CONN_STRING_BOOK = [GLOBAL].CONFIG.SystemConnectionString
                [GLOBAL].CONFIG.CLAVE_SISTEMA = "AuditaNet"
                ' An unreachable project database also produces a failed response.
                If Not DataAccess.SqlHelper.VerifyDatabaseConnection([GLOBAL].CONFIG.SystemConnectionString) Then
                    ' Only the system connection is tested here; the password and Estuder strings
                    ' are not checked. As above, a dialog precedes the exception.
                    MessageBox.Show(String.Format("No fue posible contectarse al proyecto especificado: {0}", idproject))
                    Throw New Exception(String.Format("No fue posible contectarse al proyecto especificado: {0}", idproject))
                End If
            End If
        End If
    End Sub

End Class

''' <summary>
''' Adds nothing to the SendGrid e-mail base class; each constructor passes its arguments straight
''' to the matching base constructor.
''' </summary>
Public Class CLS_SendGridManager_BAL
    Inherits PROCNASA.BusinessLayer.CLS_EmailSendGrid_BAL

    'Constructor.
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Sender As String)
        MyBase.New(Sender)
    End Sub

    Public Sub New(ApiKey As String, Sender As String)
        MyBase.New(ApiKey, Sender)
    End Sub

End Class

End Namespace
