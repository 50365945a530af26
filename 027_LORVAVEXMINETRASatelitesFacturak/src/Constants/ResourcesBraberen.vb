''' <summary>
''' Messages of the blacklist check; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ResourcesBraberen
    Public NotInheritable Class BusinessLayer
        Public Const CLS_ComprobanteBAL_ID_EFOS As String = "CLS_ComprobanteBAL_ID_EFOS"
        Public Const CLS_ComprobanteBAL_MensajeValidaEFOS As String = "CLS_ComprobanteBAL_MensajeValidaEFOS"
        Public Const CLS_ComprobanteBAL_RFCEFOS As String = "CLS_ComprobanteBAL_RFCEFOS"
    End Class
End Class
