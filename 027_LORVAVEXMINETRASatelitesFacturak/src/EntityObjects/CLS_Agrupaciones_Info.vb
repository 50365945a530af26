Namespace EntityObjects
    Public Class CLS_Agrupaciones_Info
#Region " Property Definitions  "
        ''' <summary>
        ''' Id is a String here rather than an Integer, so keys are compared as text.
        ''' </summary>
        Public Property Id As String

        Public Property Descripcion As String

#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const Id = "Id"
            Public Const Descripcion = "Descripcion"
        End Class

#End Region

    End Class
End Namespace
