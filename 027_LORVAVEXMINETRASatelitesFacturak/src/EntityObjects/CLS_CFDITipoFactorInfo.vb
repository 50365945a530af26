' Holds a single String Clave and a constant spelling its property name.
Namespace EntityObjects

Public Class CLS_CFDITipoFactorInfo

    Public Property Clave As String

    Public Class FieldName
        Public Const Clave As String = "Clave"

    End Class

End Class

End Namespace
