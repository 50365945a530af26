' Holds one record of five free-text observation slots keyed by Id and UUID, and FieldName
' supplies the column name behind each property for query-building code.
Namespace Entity
    Public Class CLS_gMaestraObservaciones_Info
#Region " Property Definitions  "
        Public Property Id As Integer

        Public Property UUID As String

        Public Property Observaciones1 As String

        Public Property Observaciones2 As String

        Public Property Observaciones3 As String

        Public Property Observaciones4 As String

        Public Property Observaciones5 As String
#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            ''' <summary>
            ''' Id reads from the NUM_DOC column, not a column named Id, so matching by property
            ''' name alone would miss it.
            ''' </summary>
            Public Const Id = "NUM_DOC"
            Public Const UUID = "UUID"
            Public Const Observaciones1 = "Observaciones1"
            Public Const Observaciones2 = "Observaciones2"
            Public Const Observaciones3 = "Observaciones3"
            Public Const Observaciones4 = "Observaciones4"
            Public Const Observaciones5 = "Observaciones5"
        End Class
#End Region
    End Class
End Namespace
