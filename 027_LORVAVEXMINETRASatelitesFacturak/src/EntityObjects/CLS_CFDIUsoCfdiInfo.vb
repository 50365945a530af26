' Holds the same four String properties as CLS_CFDIRegimenFiscalInfo, with FieldName constants
' that match each name.
Namespace EntityObjects

Public Class CLS_CFDIUsoCfdiInfo

    Public Property Clave As String
    Public Property Descripcion As String
    ''' <summary>
    ''' Plain text like Moral below; no Boolean conversion happens here.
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
