' Holds eight String properties and, unlike the other records in this folder, has no FieldName
' class of name constants.
Namespace EntityObjects
Public Class CLS_CfdiStatusInfo
    Public Property RfcEmisor As String
    Public Property RfcReceptor As String
    ''' <summary>
    ''' Total is text, so comparing or summing amounts needs parsing first.
    ''' </summary>
    Public Property Total As String
    Public Property UUID As String
    Public Property CodigoEstatus As String
    Public Property EsCancelable As String
    Public Property Estado As String
    Public Property EstatusCancelacion As String
End Class
End Namespace
