''' <summary>
''' Messages of the certificate checks; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class MensajesException
    Public Const _Configuracion_Exception_GetConfiguracionBookStructureTables_MensajeInformativo As String = "Configuracion_Exception_GetConfiguracionBookStructureTables_MensajeInformativo"
    Public Const _SAT_CancelacionError_Exception_EsPersonaFisicaOAF_MensajeInformativo As String = "SAT_CancelacionError_Exception_EsPersonaFisicaOAF_MensajeInformativo"
    Public Const _SAT_DescargarCertificados_Exception_ErrorAlCrearTablaSQLServer_MensajeUsuario As String = "SAT_DescargarCertificados_Exception_ErrorAlCrearTablaSQLServer_MensajeUsuario"
    Public Const _SAT_DescargarCertificados_Exception_OcurrioUnError_MensajeInformativo As String = "SAT_DescargarCertificados_Exception_OcurrioUnError_MensajeInformativo"
    Public Const _SmtpLogin_eSatelite_AsuntoMensaje As String = "SmtpLogin_eSatelite_AsuntoMensaje"
End Class
