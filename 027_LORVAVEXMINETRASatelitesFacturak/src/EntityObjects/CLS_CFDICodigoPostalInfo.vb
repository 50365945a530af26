' Holds five String properties and a FieldName class whose constants spell each property name, so
' a renamed property needs its constant renamed as well.
Namespace EntityObjects

Public Class CLS_CFDICodigoPostalInfo

    Public Property CodigoPostal As String
    Public Property Estado As String
    Public Property Municipio As String
    Public Property Localidad As String
    ''' <summary>
    ''' Kept as raw text; no conversion to another type happens in this class.
    ''' </summary>
    Public Property EstimuloFranjaFronteriza As String

    Public Class FieldName
        Public Const CodigoPostal As String = "CodigoPostal"
        Public Const Estado As String = "Estado"
        Public Const Municipio As String = "Municipio"
        Public Const Localidad As String = "Localidad"
        Public Const EstimuloFranjaFronteriza As String = "EstimuloFranjaFronteriza"

    End Class

End Class

End Namespace
