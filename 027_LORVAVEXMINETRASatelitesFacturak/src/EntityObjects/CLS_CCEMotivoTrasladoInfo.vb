Namespace EntityObjects
    ''' <summary>
    ''' Transfer-reason catalog entry. Both fields are text and are read from same-named columns.
    ''' </summary>
    Public Class CLS_CCEMotivoTrasladoInfo
#Region " Property Definitions  "
        Public Property MotivoTraslado As String

        Public Property Descripcion As String
#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const MotivoTraslado = "MotivoTraslado"
            Public Const Descripcion = "Descripcion"
        End Class

#End Region

    End Class
End Namespace
