Namespace EntityObjects
    ''' <summary>
    ''' Customs-unit catalog entry. Both fields are text and stay Nothing until filled.
    ''' </summary>
    Public Class CLS_CCEUnidadAduanaInfo
#Region " Property Definitions  "
        Public Property UnidadAduana As String

        Public Property Descripcion As String
#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const UnidadAduana = "UnidadAduana"
            Public Const Descripcion = "Descripcion"
        End Class

#End Region

    End Class
End Namespace
