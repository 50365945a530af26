Namespace EntityObjects
    ''' <summary>
    ''' Municipality catalog entry. The code, state and description are all held as text.
    ''' </summary>
    Public Class CLS_CCEMunicipioInfo
#Region " Property Definitions  "
        Public Property Municipio As String

        Public Property Estado As String

        Public Property Descripcion As String

#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const Municipio = "Municipio"
            Public Const Estado = "Estado"
            Public Const Descripcion = "Descripcion"
        End Class

#End Region

    End Class
End Namespace
