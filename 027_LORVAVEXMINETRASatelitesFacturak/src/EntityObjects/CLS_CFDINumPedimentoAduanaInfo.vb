' Holds four String properties and a FieldName class whose constants equal the property names.
Namespace EntityObjects

Public Class CLS_CFDINumPedimentoAduanaInfo

    Public Property Clave As String
    Public Property Patente As String
    Public Property Ejercicio As String
    ''' <summary>
    ''' Kept as text, so any numeric use needs an explicit conversion first.
    ''' </summary>
    Public Property Cantidad As String

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Patente As String = "Patente"
        Public Const Ejercicio As String = "Ejercicio"
        Public Const Cantidad As String = "Cantidad"

    End Class

End Class

End Namespace
