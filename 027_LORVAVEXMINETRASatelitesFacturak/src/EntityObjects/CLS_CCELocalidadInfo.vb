Namespace EntityObjects
    ''' <summary>
    ''' Locality catalog entry. Property names match the FieldName constants one to one.
    ''' </summary>
    Public Class CLS_CCELocalidadInfo
#Region " Property Definitions  "
        Public Property Localidad As String

        Public Property Estado As String

        Public Property Descripcion As String
#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const Localidad = "Localidad"
            Public Const Estado = "Estado"
            Public Const Descripcion = "Descripcion"
        End Class

#End Region

    End Class
End Namespace
