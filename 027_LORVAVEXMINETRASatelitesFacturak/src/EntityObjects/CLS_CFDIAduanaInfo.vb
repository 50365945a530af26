Namespace EntityObjects
    ''' <summary>
    ''' Customs-office catalog entry. Clave is text, so leading zeros are kept.
    ''' </summary>
    Public Class CLS_CFDIAduanaInfo
#Region " Property Definitions  "
        Public Property Clave As String

        Public Property Descripcion As String

#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const Clave = "Clave"
            Public Const Descripcion = "Descripcion"
        End Class

#End Region

    End Class
End Namespace
