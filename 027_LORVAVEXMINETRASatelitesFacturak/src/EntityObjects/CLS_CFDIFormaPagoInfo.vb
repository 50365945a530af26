' Holds five String properties and a FieldName class mirroring their names as constants; nothing
' is checked or converted on assignment.
Namespace EntityObjects

Public Class CLS_CFDIFormaPagoInfo

    Public Property Clave As String
    Public Property Descripcion As String
    ''' <summary>
    ''' Stored as text rather than Boolean, so reading it as a yes or no value needs a conversion by
    ''' the caller.
    ''' </summary>
    Public Property Bancarizado As String
    Public Property PatronCuentaOrdenante As String
    Public Property PatronCuentaBeneficiaria As String

    Public Class FieldName
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
        Public Const Bancarizado As String = "Bancarizado"
        Public Const PatronCuentaOrdenante As String = "PatronCuentaOrdenante"
        Public Const PatronCuentaBeneficiaria As String = "PatronCuentaBeneficiaria"

    End Class

End Class

End Namespace
