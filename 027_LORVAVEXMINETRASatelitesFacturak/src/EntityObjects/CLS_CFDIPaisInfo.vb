' Holds six String properties with no behavior, plus a FieldName class giving each property's name
' as a constant.
Namespace EntityObjects

Public Class CLS_CFDIPaisInfo

    Public Property Clave As String
    Public Property Descripcion As String
    ''' <summary>
    ''' These format and validation values are only stored as text here; this class applies none of
    ''' them to any input.
    ''' </summary>
    Public Property FormatoCP As String
    Public Property FormatoIdentidadTributaria As String
    Public Property ValidacionIdentidadTributaria As String
    Public Property Agrupaciones As String

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const FormatoCP As String = "FormatoCP"
        Public Const FormatoIdentidadTributaria As String = "FormatoIdentidadTributaria"
        Public Const ValidacionIdentidadTributaria As String = "ValidacionIdentidadTributaria"
        Public Const Agrupaciones As String = "Agrupaciones"
    End Class

End Class

End Namespace
