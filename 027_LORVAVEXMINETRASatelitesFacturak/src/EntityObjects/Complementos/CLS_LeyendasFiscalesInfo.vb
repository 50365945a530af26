' Plain data holders for fiscal legends: CLS_LeyendasFiscalesInfo keeps a list of CLS_LeyendaInfo
' entries, and each class nests string constants naming its fields.
Namespace EntityObjects.Complementos
Public Class CLS_LeyendaInfo


    Public Property DisposicionFiscal As String
    Public Property Norma As String
    Public Property TextoLeyenda As String

    Class FieldNames
        Public Const DisposicionFiscal As String = "DisposicionFiscal"
        Public Const Norma As String = "Norma"
        Public Const TextoLeyenda As String = "TextoLeyenda"
    End Class
End Class
Public Class CLS_LeyendasFiscalesInfo


    Public Property Id As Integer = 0

    Public Property Version As String = "1.0"

    Public Property Leyendas As New List(Of CLS_LeyendaInfo)




    Class FieldNames
        ''' <summary>
        ''' Id is keyed as NUM_DOC rather than by its property name.
        ''' </summary>
        Public Const ID As String = "NUM_DOC"
        Public Const Version As String = "Version"
        Public Const OperacionId As String = "OperacionId"
        Public Const OperacionBookId As String = "OperacionBookId"
    End Class
End Class
End Namespace
