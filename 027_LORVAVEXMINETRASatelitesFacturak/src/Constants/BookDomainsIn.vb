''' <summary>
''' Names of the addenda books and their fields; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class BookDomainsIn
    Public Const CAMPO_ADDENDAARCHIVOXML As String = "CAMPO_ADDENDAARCHIVOXML"
    Public Const CAMPO_ADDENDAGENERAL As String = "CAMPO_ADDENDAGENERAL"
    Public Const CAMPO_ADDENDALIBROID As String = "CAMPO_ADDENDALIBROID"
    Public Const CAMPO_ADDENDATIPO As String = "CAMPO_ADDENDATIPO"
    Public Const CAMPO_ADDENDATIPOCOMPLEMENTO As String = "CAMPO_ADDENDATIPOCOMPLEMENTO"
    Public Const CAMPO_ADDENDAVISTAID As String = "CAMPO_ADDENDAVISTAID"
    Public Const CAMPO_LOCALIDAD_NOMBRECOMERCIAL As String = "CAMPO_LOCALIDAD_NOMBRECOMERCIAL"
    Public Const CAMPO_RFC As String = "CAMPO_RFC"
    Public Const FACTURA_ADDENDAS_ENCABEZADO As String = "FACTURA_ADDENDAS_ENCABEZADO"
    Public Const ID_ADDENDA As String = "ID_ADDENDA"
    Public Const TIPO_COMPROBANTE_ADDENDA As String = "TIPO_COMPROBANTE_ADDENDA"
    Public Const ADDENDA_ID As String = "ADDENDA_ID"
    Public Const DOCUMENTO_ID As String = "DOCUMENTO_ID"
    Public Const ID_DOCUMENTO As String = "ID_DOCUMENTO"
    Public Const LIBRO_ID As String = "LIBRO_ID"
End Class
