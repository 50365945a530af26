' Holds process-wide configuration objects and connection strings as module-level globals shared
' across the business layer; both connection strings start empty until something assigns them.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace BusinessLayer
Public Module MOD_General
    Public gGeneralConfig As CLS_GeneralConfigInfo
    Public gGuardataConfig As Satelites.Facturak.Entity.CLS_GeneralConfigInfo
    Public gSystemConfig As New Satelites.Facturak.CLS_ConfiguracionInfo
    Public gSinfConnectionString As String = ""
    Public gGuardataConnectionString As String = ""
    Public Const gCatalogosSATWebFolder As String = "http://www.catalogos.example/catalogosSAT/"

End Module
End Namespace
