' Holds the same fields as CLS_CFDICodigoPostalInfo minus EstimuloFranjaFronteriza, all as
' Strings, plus a nested class of matching name constants.
Namespace EntityObjects

Public Class CLS_CFDICodigoPostal2Info

    Public Property CodigoPostal As String
    Public Property Estado As String
    Public Property Municipio As String
    Public Property Localidad As String

    Public Class FieldName
        Public Const CodigoPostal As String = "CodigoPostal"
        Public Const Estado As String = "Estado"
        Public Const Municipio As String = "Municipio"
        Public Const Localidad As String = "Localidad"

    End Class

End Class

End Namespace
