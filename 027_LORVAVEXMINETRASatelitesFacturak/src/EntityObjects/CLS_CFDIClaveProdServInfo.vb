Namespace EntityObjects
    ''' <summary>
    ''' Product/service code entry. Clave is text, so leading zeros are kept.
    ''' </summary>
    Public Class CLS_CFDIClaveProdServInfo
#Region " Property Definitions  "
        Public Property Clave As String

        Public Property Descripcion As String

        ''' <summary>
        ''' This is kept as the stored text, so compare the stored value rather than converting it
        ''' to Boolean.
        ''' </summary>
        Public Property EstimuloFranjaFronteriza As String

#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            Public Const Clave = "Clave"
            Public Const Descripcion = "Descripcion"
            Public Const EstimuloFranjaFronteriza = "EstimuloFranjaFronteriza"
        End Class

#End Region

    End Class
End Namespace
