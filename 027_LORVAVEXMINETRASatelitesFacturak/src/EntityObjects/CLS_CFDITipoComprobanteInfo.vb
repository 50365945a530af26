' Holds a Clave and Descripcion as Strings, with FieldName constants naming both properties.
Namespace EntityObjects

Public Class CLS_CFDITipoComprobanteInfo

    Public Property Clave As String
    Public Property Descripcion As String

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"

    End Class

End Class

End Namespace
