Namespace EntityObjects.Interfaces.Terra

''' <summary>
''' Holds an issuing RFC, a document type and a series together. These are auto-properties, so the
''' strings start as Nothing and Id starts at 0.
''' </summary>
Public Class CLS_Tab_CIAXTIPO_TerraInfo

    Public Property Id() As Integer
    Public Property RFC_Emisor() As String   'CADA SUCURSAL DEL CORPORATIVO TIENE UN RFC Y PUEDE SER QUE EL EMISOR DEL DOCUMENTO SEA DIFERENTE A LA EMPRESA QUE ESTA REALIZANDO LA VENTA
    Public Property TipoDocumento() As String
    Public Property Serie() As String

    Public Class FieldNames
        ''' <summary>
        ''' Id is kept in Num_Doc.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const RFC_Emisor As String = "RFC_Emisor"
        Public Const TipoDocumento As String = "TipoDocumento"
        Public Const Serie As String = "Serie"
    End Class

End Class
End Namespace
