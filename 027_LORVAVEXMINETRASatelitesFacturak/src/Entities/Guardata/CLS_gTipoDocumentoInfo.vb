' Holds one document-type entry with a type code, a description and two free string values. Id
' maps to NUM_DOC, and the other FieldName constants match their property names apart from letter
' case.
Namespace Entities.Guardata
    Public Class CLS_gTipoDocumentoInfo

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const TypeDocument As String = "TypeDocument"
            Public Const Description As String = "Description"
            Public Const Value1 As String = "Value1"
            Public Const Value2 As String = "Value2"

        End Class

        Public Property Id As Integer

        Public Property TypeDocument As String

        Public Property Description As String

        ''' <summary>
        ''' value1 and value2 differ only in case from the Value1 and Value2 column constants.
        ''' </summary>
        Public Property value1 As String

        Public Property value2 As String

    End Class
End Namespace
