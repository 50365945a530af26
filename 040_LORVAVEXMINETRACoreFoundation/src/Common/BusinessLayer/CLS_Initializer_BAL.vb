' Loads the shared PROCNASA.GLOBAL.CONFIG, writes the projects the license service returns into a
' serialized project file, and checks user credentials against dbTABPASS. LoadLorvavex has to run
' first. SincronizeAndCreateProjectFile and Login both call it, then read license and connection
' values from the global CONFIG it fills. Login reports failure as a message string and marks the
' user as logged in only after ExistUsuario_ finds a matching row.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Common.BusinessLayer
Public Class CLS_Initializer_BAL
    Private m_SettingsLoaded As Boolean? = Nothing
    Private m_LoggedIn As Boolean? = Nothing

    Public m_LoadSettings As Boolean = True
    Private LastSettingsLoad As Date
    Public Property SERVICE_DEFAULT_NAME As String
    Public Property ServiceAlias As String

#Region "Properties"

    ''' <summary>
    ''' A backing field that was never assigned reads as False.
    ''' </summary>
    Public ReadOnly Property LoggedIn() As Boolean
        Get
            Return If(m_LoggedIn, False)
        End Get
    End Property

    Public ReadOnly Property SettingsLoaded() As Boolean
        Get
            Return If(m_SettingsLoaded, False)
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Returns False without contacting the license service when CONFIG has no license serial.
    ''' Otherwise it writes that serial's projects through CLS_Project.SerializeProjects, and
    ''' CLS_Monitor_BAL reads them back with DeserializeProjects. A True result is what lets the
    ''' monitor start its loop.
    ''' </summary>
    Public Function SincronizeAndCreateProjectFile() As Boolean
        LoadLorvavex(AppDomain.CurrentDomain.BaseDirectory)


        If String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.LicenseSerial) Then
            Return False
        End If

        Dim leensingManager As CLS_LicenseServiceProxy = New CLS_LicenseServiceProxy()

        leensingManager.LicenseServiceActive()


        Dim projects As List(Of CLS_ProjectInfo) = leensingManager.GetProjects(PROCNASA.GLOBAL.CONFIG.LicenseSerial)

        Dim projecManagerBal As CLS_Project = New CLS_Project()

        projecManagerBal.SerializeProjects(projects)

        Return True

    End Function

    Public Sub LoadLorvavex(Path As String)
        Try
            ' CONFIG is rebuilt only when it is absent or has no system connection string, so
            ' later calls reuse what the first call read. Any exception is discarded, so callers
            ' check the CONFIG values they need themselves.
            If PROCNASA.GLOBAL.CONFIG Is Nothing OrElse String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                PROCNASA.GLOBAL.CONFIG = New PROCNASA.BusinessLayer.CLS_Config99("Lorvavex", Path)
                PROCNASA.GLOBAL.CONFIG.Read()
                PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = PROCNASA.GLOBAL.CONFIG.PassConnectionString
                PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = "Minetra"
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Parameters(0) is the login and Parameters(1) the password. Returns an empty string on
    ''' success. Otherwise it returns a message for a failed connection to the system or pass
    ''' database, fewer than two parameters, or no matching user, or the text of any exception
    ''' thrown on the way.
    ''' </summary>
    Public Function Login(ByVal Parameters() As String, Path As String) As String
        Dim result As String

        Try
            LoadLorvavex(Path)

            If Not PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) OrElse Not PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(PROCNASA.GLOBAL.CONFIG.PassConnectionString) Then
                result = String.Format("No fue posible conectarse con los datos de conexion: {0}", PROCNASA.GLOBAL.CONFIG.ProjectName)
                Return result
            End If

            If Parameters.Length > 1 Then

                If ExistUsuario_(Parameters(0), Parameters(1), PROCNASA.GLOBAL.CONFIG.PassConnectionString) Then
                    PROCNASA.GLOBAL.gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(Parameters(0))
                    m_LoggedIn = True
                Else
                    result = "El usuario especificado no existe, favor de verificar los datos."
                    Return result
                End If
            Else
                result = "No se establecieron los datos de usuario"
                Return result
            End If

            result = String.Empty

        Catch ex As Exception
            result = ex.Message

        End Try

        Return result
    End Function

    ''' <summary>
    ''' True when a dbTABPASS row has this login and a PASET equal to either encoding of the
    ''' password. The Codifica_(…, True) form is compared under the default collation, and the plain
    ''' form is compared case-sensitively. Errors are rethrown with the method name prefixed.
    ''' </summary>
    Public Function ExistUsuario_(ByVal user As String, ByVal password As String, passConnectionString As String) As Boolean
        Try
            Dim vConsulta As New Text.StringBuilder

            vConsulta.AppendLine("SELECT")
            vConsulta.AppendLine("ID")
            vConsulta.AppendLine(",LOGIN")
            vConsulta.AppendLine(",PASET")
            vConsulta.AppendLine("FROM dbTABPASS")
            vConsulta.AppendLine(String.Format("WHERE LOGIN='{0}'", SqlText(user)))
            vConsulta.AppendLine(String.Format("AND (PASET='{0}' ", SqlText(PROCNASA.Funciones.Codifica_(password, True))))
            vConsulta.AppendLine(String.Format("OR PASET COLLATE SQL_Latin1_General_CP1_CS_AS = '{0}')", SqlText(PROCNASA.Funciones.Codifica_(password))))
            vConsulta.AppendLine("")

            Dim responseTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(vConsulta.ToString(), passConnectionString)
            Return responseTable.Rows.Count > 0
        Catch ex As Exception
            Throw New Exception(String.Format("ExistUsuario_: {0}", ex.Message), ex)
        End Try
    End Function

    Private Shared Function SqlText(value As String) As String
        ' Turns Nothing into an empty string and doubles each single quote so the value stays
        ' inside its quoted SQL literal. For example, it's becomes it''s.
        Return If(value, String.Empty).Replace("'", "''")
    End Function

    Private Sub LicenseWatcher_Changed(sender As Object, e As FileSystemEventArgs)
        m_LoadSettings = True
    End Sub
End Class
End Namespace
