Namespace EntityObjects
    ''' <summary>
    ''' State catalog entry. Every field is text and stays Nothing until it is filled from a row.
    ''' </summary>
    Public Class CLS_CCEEstadoInfo
#Region " Property Definitions  "
        Public Property Clave As String

        Public Property Pais As String

        Public Property NombreEstado As String
#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const Clave = "Clave"
            Public Const Pais = "Pais"
            Public Const NombreEstado = "NombreEstado"
        End Class

#End Region

    End Class
End Namespace
