' Holds four String properties with no logic or validation; the nested FieldName class repeats
' each property's name as a string constant.
Namespace EntityObjects

Public Class CLS_CFDIClaveUnidadInfo

    Public Property Clave As String
    Public Property Nombre As String
    Public Property Descripcion As String
    Public Property Simbolo As String

    ''' <summary>
    ''' Each constant's text equals its property name, so renaming a property means editing the
    ''' matching constant too.
    ''' </summary>
    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const Simbolo As String = "Simbolo"

    End Class

End Class

End Namespace
