' Holds Clave and Descripcion as Strings alongside FieldName constants that repeat those two
' property names.
Namespace EntityObjects

Public Class CLS_CFDITipoRelacionInfo

    Public Property Clave As String
    Public Property Descripcion As String

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
    End Class

End Class

End Namespace
