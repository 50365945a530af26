''' <summary>
''' Captions of the receipts' business layer; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ResourcesWebExpert
    Public NotInheritable Class BusinessLayer
        Public Const CLS_ComprobanteBAL_Ciudad As String = "CLS_ComprobanteBAL_Ciudad"
        Public Const CLS_ComprobanteBAL_Clave As String = "CLS_ComprobanteBAL_Clave"
        Public Const CLS_ComprobanteBAL_Descripcion As String = "CLS_ComprobanteBAL_Descripcion"
        Public Const CLS_ComprobanteBAL_Igual As String = "CLS_ComprobanteBAL_Igual"
        Public Const CLS_ComprobanteBAL_InsertarCiudad As String = "CLS_ComprobanteBAL_InsertarCiudad"
        Public Const CLS_ComprobanteBAL_InsertarClave As String = "CLS_ComprobanteBAL_InsertarClave"
        Public Const CLS_ComprobanteBAL_InsertarDescripcion As String = "CLS_ComprobanteBAL_InsertarDescripcion"
        Public Const CLS_ComprobanteBAL_InsertarMoneda As String = "CLS_ComprobanteBAL_InsertarMoneda"
        Public Const CLS_ComprobanteBAL_InsertarSimboloDescripcion As String = "CLS_ComprobanteBAL_InsertarSimboloDescripcion"
        Public Const CLS_ComprobanteBAL_MensajeFolio As String = "CLS_ComprobanteBAL_MensajeFolio"
        Public Const CLS_ComprobanteBAL_MensajeFolioSiguiente As String = "CLS_ComprobanteBAL_MensajeFolioSiguiente"
        Public Const CLS_ComprobanteBAL_Moneda As String = "CLS_ComprobanteBAL_Moneda"
        Public Const CLS_ComprobanteBAL_Serie As String = "CLS_ComprobanteBAL_Serie"
        Public Const CLS_ComprobanteBAL_SimboloMoneda As String = "CLS_ComprobanteBAL_SimboloMoneda"
        Public Const CLS_ComprobanteBAL_TextBox As String = "CLS_ComprobanteBAL_TextBox"
        Public Const CLS_ComprobanteBAL_TipoCampoDescripcion As String = "CLS_ComprobanteBAL_TipoCampoDescripcion"
    End Class
End Class
