Namespace EntityObjects
    ''' <summary>
    ''' Trade-term catalog entry. The code and its description are read from same-named columns.
    ''' </summary>
    Public Class CLS_CCEIncotermInfo
#Region " Property Definitions  "
        Public Property Incoterm As String

        Public Property Descripcion As String
#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const Incoterm = "Incoterm"
            Public Const Descripcion = "Descripcion"
        End Class
#End Region

    End Class
End Namespace
