' Holds settings and connection strings as module-level globals, so any code in the project can
' read them without passing them around.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Public Module MOD_General
    Public Const gCatalogosSATWebFolder As String = "http://www.invoicing.example/catalogosSAT/"
    Public gSystemConfig As New CLS_ConfiguracionInfo
    ''' <summary>
    ''' Unlike gSystemConfig, these config objects stay Nothing until some code assigns them.
    ''' </summary>
    Public gGeneralConfig As CLS_GeneralConfigInfo
    Public gInterfaseBetaConfig As CLS_InterfaseBetaConfigInfo
    Public gSinfConnectionString As String = String.Empty
    Public gGuardataConnectionString As String = String.Empty
    Public gGuardataConfig As Entity.CLS_GeneralConfigInfo

End Module
