' Holds three String properties and matching name constants in FieldName.
Namespace EntityObjects

Public Class CLS_CFDIMonedaInfo

    Public Property Clave As String
    Public Property Descripcion As String
    ''' <summary>
    ''' Text, not a number, so it must be parsed before any arithmetic.
    ''' </summary>
    Public Property Decimales As String

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const Decimales As String = "Decimales"

    End Class

End Class

End Namespace
