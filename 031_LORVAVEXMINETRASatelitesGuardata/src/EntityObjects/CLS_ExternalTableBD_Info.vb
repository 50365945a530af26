' Defines a flat record of string properties, one per column of an external table, with a nested
' FieldName class whose constants spell each column name.
Namespace EntityObjects
Public Class CLS_ExternalTableBD_Info


    Public Property RFC() As String
    Public Property XML() As String
    Public Property PDF() As String
    Public Property Serie() As String
    Public Property Folio() As String
    Public Property UUID() As String
    Public Property PDFName() As String
    Public Property XMLName() As String
    Public Property Fecha() As String

    Public Property Procesado() As String

    Public Property Cancelado() As String

    ''' <summary>
    ''' Each constant holds exactly the same text as the property it is named after, so column
    ''' lookups by these names line up with the properties.
    ''' </summary>
    Public Class FieldName
        Public Const RFC As String = "RFC"
        Public Const XML As String = "XML"
        Public Const PDF As String = "PDF"
        Public Const Serie As String = "Serie"
        Public Const Folio As String = "Folio"
        Public Const UUID As String = "UUID"
        Public Const PDFName As String = "PDFName"
        Public Const XMLName As String = "XMLName"
        Public Const Fecha As String = "Fecha"
        Public Const Procesado As String = "Procesado"
        Public Const Cancelado As String = "Cancelado"
    End Class

End Class
End Namespace
