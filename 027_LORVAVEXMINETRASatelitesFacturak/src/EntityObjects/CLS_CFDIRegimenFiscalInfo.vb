' Holds four String properties and a FieldName class with one constant per property, each equal to
' the property's name.
Namespace EntityObjects

Public Class CLS_CFDIRegimenFiscalInfo

    Public Property Clave As String
    Public Property Descripcion As String
    ''' <summary>
    ''' Fisica and Moral are plain text, not Booleans.
    ''' </summary>
    Public Property Fisica As String
    Public Property Moral As String

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const Fisica As String = "Fisica"
        Public Const Moral As String = "Moral"

    End Class

End Class

End Namespace
