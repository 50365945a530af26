''' <summary>
''' Names of the interfaces' configuration values; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Configuracion
    Public Const BookContable As String = "BookContable"
    Public Const BookContableInd As String = "BookContableInd"
    Public Const CetificatePath As String = "CetificatePath"
    Public Const ConfigurationDetail As String = "ConfigurationDetail"
    Public Const CREAR_CUENTAS As String = "CREAR_CUENTAS"
    Public Const CREAR_CUENTAS_C As String = "CREAR_CUENTAS_C"
    Public Const CuentaAcreedoraDef As String = "CuentaAcreedoraDef"
    Public Const CuentaDeudoraDef As String = "CuentaDeudoraDef"
    Public Const KeyPath As String = "KeyPath"
    Public Const PadreInd As String = "PadreInd"
    Public Const PasswordCertificado As String = "PasswordCertificado"
    Public Const PasswordPAC As String = "PasswordPAC"
    Public Const PfxPath As String = "PfxPath"
    Public Const TimbreFiscalDigitalActivado As String = "TimbreFiscalDigitalActivado"
    Public Const UsuarioPAC As String = "UsuarioPAC"
End Class
