' Holds three String properties, InicioVigencia and FinVigencia included, so no date parsing or
' range check happens here, plus matching name constants.
Namespace EntityObjects

Public Class CLS_CFDIPatenteAduanalInfo

    Public Property Clave As String
    Public Property InicioVigencia As String
    Public Property FinVigencia As String

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const InicioVigencia As String = "InicioVigencia"
        Public Const FinVigencia As String = "FinVigencia"
    End Class

End Class

End Namespace
