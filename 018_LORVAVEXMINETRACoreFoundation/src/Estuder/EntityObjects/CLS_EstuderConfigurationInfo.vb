' Holds the program's settings in one object: client and company identity, images, SMTP mail
' access, backup notices, proxy access, training mode, user, culture, theme and statistics.
' FieldName pairs most properties with a stored field name, while the property initializers give
' the values a new object starts with. Some string properties start as String.Empty and others as
' Nothing, so callers must check each one before use.
Namespace Estuder.EntityObjects
Public Class CLS_EstuderConfigurationInfo
    ''' <summary>
    ''' Neither constant is a property initializer: ImageName starts as "minetra.ico" and
    ''' LogoFileName as "MinetraLogo.PNG".
    ''' </summary>
    Public Const DefaultImageName As String = "minetra.jpg"
    Public Const DefaultLogoName As String = "logoMinetra.png"

    ''' <summary>
    ''' Nunca is 0, so a new object's BackupFrecuency is Nunca until it is set.
    ''' </summary>
    Public Enum backupsFrecuency
        Nunca = 0
        Siempre = 1
        PorDia = 2
    End Enum

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Constant and property names do not always match: CompanyName goes with RazonSocial,
    ''' ImageBytes with Image, AdminEmail with AdministratorEmail and BackupDays with
    ''' BackupNotificationDays. CultureFormat and Theme have no constant.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "Id"
        Public Const ClientName As String = "Nombre"
        Public Const ClientAddress As String = "Direccion"
        Public Const CompanyName As String = "Empresa"
        Public Const ImageName As String = "NombreImg"
        Public Const ImageBytes As String = "Imagen"
        Public Const SmtpServer As String = "SmtpServer"
        Public Const SmtpPort As String = "SmtpPort"
        Public Const SmtpLogin As String = "SmtpLogin"
        Public Const SmtpPassword As String = "SmtpPass"
        Public Const SmtpSSL As String = "SmtpSSL"
        Public Const AdminEmail As String = "AdminEmail"
        Public Const BackupNotification As String = "RespAvisos"
        Public Const BackupDays As String = "RespDias"
        Public Const BackupDirectory As String = "RespDirect"
        Public Const BackupFrecuency As String = "BackupFrecuency"

        Public Const LogoFileName As String = "LogoFileName"
        Public Const LogoFileData As String = "LogoFileData"

        Public Const IsProxy As String = "IsProxy"
        Public Const ProxyServer As String = "ProxyServer"
        Public Const ProxyPort As String = "ProxyPort"
        Public Const ProxyDomain As String = "ProxyDomain"
        Public Const ProxyLogin As String = "ProxyLogin"
        Public Const ProxyPassword As String = "ProxyPass"
        Public Const IsTraining As String = "IsTraining"
        Public Const LastProductionProjectId As String = "LastProductionProjectId"
        Public Const OptionTypeId As String = "OptionTypeId"

        Public Const UserName As String = "UserName"
        Public Const SendStatistics As String = "SendStatistics"
    End Class

    Public Property OptionTypeId As Integer
    Public Property Id As Integer
    ''' <summary>
    ''' These strings start as String.Empty. SmtpServer, ProxyServer, ProxyDomain, UserName,
    ''' CultureFormat and Theme have no initializer and start as Nothing.
    ''' </summary>
    Public Property ClientName As String = String.Empty
    Public Property ClientAddress As String = String.Empty
    Public Property RazonSocial As String = String.Empty
    Public Property ImageName As String = "minetra.ico"
    ''' <summary>
    ''' The byte array stays Nothing until loaded, and so does LogoFileData.
    ''' </summary>
    Public Property Image As Byte()

    ''' <summary>
    ''' Sever para SMTP
    ''' </summary>
    Public Property SmtpServer As String
    ''' <summary>
    ''' Puerto del servidor SMTP
    ''' </summary>
    Public Property SmtpPort As Integer
    ''' <summary>
    ''' Login para control de acceso del servidor SMTP
    ''' </summary>
    Public Property SmtpLogin As String = String.Empty
    ''' <summary>
    ''' Password para control de acceso del servidor SMTP
    ''' </summary>
    Public Property SmtpPass As String = String.Empty
    ''' <summary>
    ''' Both Boolean properties here default to False, and SmtpPort to 0, until loaded.
    ''' </summary>
    Public Property SmtpSSL As Boolean

    Public Property AdministratorEmail As String = String.Empty

    ''' <summary>
    ''' BackupNotificationDays is stored under "RespDias" next to the notice flag "RespAvisos".
    ''' </summary>
    Public Property BackupNotification As Boolean
    Public Property BackupNotificationDays As Integer
    Public Property BackupDirectory As String = String.Empty
    Public Property BackupFrecuency As backupsFrecuency

    Public Property LogoFileName() As String = "MinetraLogo.PNG"
    Public Property LogoFileData() As Byte()

    ''' <summary>
    ''' IsProxy starts False, ProxyPort starts at 0, and the proxy strings start as described above.
    ''' </summary>
    Public Property IsProxy() As Boolean
    Public Property ProxyServer() As String
    Public Property ProxyPort() As Integer
    Public Property ProxyDomain() As String
    Public Property ProxyLogin() As String = String.Empty
    Public Property ProxyPass() As String = String.Empty
    ''' <summary>
    ''' IsTraining and LastProductionProjectId start as False and 0.
    ''' </summary>
    Public Property IsTraining() As Boolean
    Public Property LastProductionProjectId() As Integer
    Public Property UserName As String
    ''' <summary>Culture name (e.g. es-MX) and skin that the program applies through GLOBAL.Customization.</summary>
    Public Property CultureFormat As String
    Public Property Theme As String
    ''' <summary>Whether the download service sends its usage statistics (set by its installation wizard).</summary>
    Public Property SendStatistics As Boolean
End Class
End Namespace
