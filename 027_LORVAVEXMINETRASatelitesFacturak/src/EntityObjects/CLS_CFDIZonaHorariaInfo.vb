' Holds an Identificador and ZonaHoraria as Strings, plus FieldName constants equal to those
' property names.
Namespace EntityObjects

Public Class CLS_CFDIZonaHorariaInfo

    Public Property Identificador As String
    Public Property ZonaHoraria As String

    Public Class FieldName
        Public Const Identificador As String = "Identificador"
        Public Const ZonaHoraria As String = "ZonaHoraria"

    End Class

End Class

End Namespace
