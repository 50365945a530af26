''' <summary>
''' Messages of the receipts' business layer; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ResourcesFacturak
    Public NotInheritable Class BusinessLayer
        Public Const CLS_CadenalBAL_ErrorAlGuardarReporte As String = "CLS_CadenalBAL_ErrorAlGuardarReporte"
        Public Const CLS_CadenalBAL_ErrorObtenerXMLAcuse As String = "CLS_CadenalBAL_ErrorObtenerXMLAcuse"
        Public Const CLS_ComprobanteBAL_ErrorAlValidarFolioMensual As String = "CLS_ComprobanteBAL_ErrorAlValidarFolioMensual"
        Public Const CLS_ComprobanteBAL_ErrorAlValidarUUIDMensual As String = "CLS_ComprobanteBAL_ErrorAlValidarUUIDMensual"
        Public Const CLS_ComprobanteBAL_ErrorObtenerXML As String = "CLS_ComprobanteBAL_ErrorObtenerXML"
        Public Const CLS_ComprobanteBAL_MensajeError As String = "CLS_ComprobanteBAL_MensajeError"
        Public Const CLS_ComprobanteBAL_NombreReporteFacRec As String = "CLS_ComprobanteBAL_NombreReporteFacRec"
    End Class
End Class
