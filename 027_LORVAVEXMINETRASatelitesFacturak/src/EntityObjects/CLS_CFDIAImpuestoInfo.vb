' Holds one tax catalogue row: a key and description plus Retencion, Traslado and LocalFederal
' values kept as strings. FieldName gives each column name, identical to its property name.
Namespace EntityObjects
    Public Class CLS_CFDIAImpuestoInfo
#Region " Property Definitions  "
        Public Property Clave As String

        Public Property Descripcion As String

        ''' <summary>
        ''' No conversion happens here, so callers interpret these three values as plain text.
        ''' </summary>
        Public Property Retencion As String

        Public Property Traslado As String

        Public Property LocalFederal As String

#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const Clave = "Clave"
            Public Const Descripcion = "Descripcion"
            Public Const Retencion = "Retencion"
            Public Const Traslado = "Traslado"
            Public Const LocalFederal = "LocalFederal"
        End Class

#End Region

    End Class
End Namespace
