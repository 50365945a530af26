''' <summary>
''' Names of the addenda books and their fields: the addendas' book and the fields its structure makes (CLS_AddendaBAL.GetBookStructure),
''' the others as CLS_AddendaInfo.FieldName names them; the last four, of the addenda documents' books, still hold their own names.
''' </summary>
Public NotInheritable Class BookDomainsIn
    Public Const CAMPO_ADDENDAARCHIVOXML As String = "PDF"
    Public Const CAMPO_ADDENDAGENERAL As String = "IsAddendaGeneral"
    Public Const CAMPO_ADDENDALIBROID As String = "AddendaBookId"
    Public Const CAMPO_ADDENDATIPO As String = "Cliente"
    Public Const CAMPO_ADDENDATIPOCOMPLEMENTO As String = "AddendaComplemento"
    Public Const CAMPO_ADDENDAVISTAID As String = "AddendaViewId"
    Public Const CAMPO_LOCALIDAD_NOMBRECOMERCIAL As String = "RazonSocial"
    Public Const CAMPO_RFC As String = "RFC"
    Public Const FACTURA_ADDENDAS_ENCABEZADO As String = "eFact_Addendas"
    Public Const ID_ADDENDA As String = "Num_Doc"
    Public Const TIPO_COMPROBANTE_ADDENDA As String = "Documentos"
    Public Const ADDENDA_ID As String = "ADDENDA_ID"
    Public Const DOCUMENTO_ID As String = "DOCUMENTO_ID"
    Public Const ID_DOCUMENTO As String = "ID_DOCUMENTO"
    Public Const LIBRO_ID As String = "LIBRO_ID"
End Class
